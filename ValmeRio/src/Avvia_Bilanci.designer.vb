Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvia_Bilanci))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
    Me.Check7 = New System.Windows.Forms.CheckBox()
    Me.SSTab1 = New System.Windows.Forms.TabControl()
    Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.DCCoord = New System.Windows.Forms.ComboBox()
    Me.Check3 = New System.Windows.Forms.CheckBox()
    Me.DcAreaBil = New System.Windows.Forms.ComboBox()
    Me.DataProgetto = New System.Windows.Forms.ComboBox()
    Me.DataSede = New System.Windows.Forms.ComboBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label16 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label15 = New System.Windows.Forms.Label()
    Me.LblSoloLoco = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label26 = New System.Windows.Forms.Label()
    Me.DCDonor = New System.Windows.Forms.ComboBox()
    Me.DCStato = New System.Windows.Forms.ComboBox()
    Me.DataFine = New System.Windows.Forms.TextBox()
    Me.DataInizio = New System.Windows.Forms.TextBox()
    Me.SSTab2 = New System.Windows.Forms.TabControl()
    Me._SSTab2_TabPage0 = New System.Windows.Forms.TabPage()
    Me.Button11 = New System.Windows.Forms.Button()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.CheckBox1 = New System.Windows.Forms.CheckBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Command66 = New System.Windows.Forms.Button()
    Me.Command56 = New System.Windows.Forms.Button()
    Me.Command63 = New System.Windows.Forms.Button()
    Me.Command73 = New System.Windows.Forms.Button()
    Me.Command11 = New System.Windows.Forms.Button()
    Me.Command62 = New System.Windows.Forms.Button()
    Me.Command84 = New System.Windows.Forms.Button()
    Me.Command90 = New System.Windows.Forms.Button()
    Me._SSTab2_TabPage1 = New System.Windows.Forms.TabPage()
    Me.CheckCD = New System.Windows.Forms.CheckBox()
    Me.Button10 = New System.Windows.Forms.Button()
    Me.Button5 = New System.Windows.Forms.Button()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Command58 = New System.Windows.Forms.Button()
    Me.Command95 = New System.Windows.Forms.Button()
    Me.Command93 = New System.Windows.Forms.Button()
    Me.Command94 = New System.Windows.Forms.Button()
    Me.Command81 = New System.Windows.Forms.Button()
    Me.Command85 = New System.Windows.Forms.Button()
    Me.Command3 = New System.Windows.Forms.Button()
    Me.Command69 = New System.Windows.Forms.Button()
    Me.Command52 = New System.Windows.Forms.Button()
    Me.Command91 = New System.Windows.Forms.Button()
    Me._SSTab2_TabPage2 = New System.Windows.Forms.TabPage()
    Me.Button7 = New System.Windows.Forms.Button()
    Me.Button6 = New System.Windows.Forms.Button()
    Me.Button4 = New System.Windows.Forms.Button()
    Me.Etichetta14 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Option3 = New System.Windows.Forms.RadioButton()
    Me.Option5 = New System.Windows.Forms.RadioButton()
    Me.Option1 = New System.Windows.Forms.RadioButton()
    Me.Option4 = New System.Windows.Forms.RadioButton()
    Me.Option7 = New System.Windows.Forms.RadioButton()
    Me.Check4 = New System.Windows.Forms.CheckBox()
    Me.Command70 = New System.Windows.Forms.Button()
    Me.Command71 = New System.Windows.Forms.Button()
    Me.Command78 = New System.Windows.Forms.Button()
    Me.Command79 = New System.Windows.Forms.Button()
    Me.Command80 = New System.Windows.Forms.Button()
    Me.Command83 = New System.Windows.Forms.Button()
    Me.Check5 = New System.Windows.Forms.CheckBox()
    Me.Check6 = New System.Windows.Forms.CheckBox()
    Me.Check8 = New System.Windows.Forms.CheckBox()
    Me.Command89 = New System.Windows.Forms.Button()
    Me.Command92 = New System.Windows.Forms.Button()
    Me.Label23 = New System.Windows.Forms.Label()
    Me.DCValute = New System.Windows.Forms.ComboBox()
    Me._SSTab2_TabPage3 = New System.Windows.Forms.TabPage()
    Me.DataGrid1 = New System.Windows.Forms.DataGridView()
    Me.Command15 = New System.Windows.Forms.Button()
    Me.Command14 = New System.Windows.Forms.Button()
    Me.Command38 = New System.Windows.Forms.Button()
    Me.ComContab3 = New System.Windows.Forms.Button()
    Me.Command48 = New System.Windows.Forms.Button()
    Me.Command75 = New System.Windows.Forms.Button()
    Me.Check1 = New System.Windows.Forms.CheckBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Etichetta8 = New System.Windows.Forms.Label()
    Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.Command41 = New System.Windows.Forms.Button()
    Me.Button8 = New System.Windows.Forms.Button()
    Me.Command35 = New System.Windows.Forms.Button()
    Me.Command37 = New System.Windows.Forms.Button()
    Me.Command4 = New System.Windows.Forms.Button()
    Me.Label21 = New System.Windows.Forms.Label()
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
    Me.Button9 = New System.Windows.Forms.Button()
    Me.SSTab1.SuspendLayout()
    Me._SSTab1_TabPage0.SuspendLayout()
    Me.SSTab2.SuspendLayout()
    Me._SSTab2_TabPage0.SuspendLayout()
    Me._SSTab2_TabPage1.SuspendLayout()
    Me._SSTab2_TabPage2.SuspendLayout()
    Me._SSTab2_TabPage3.SuspendLayout()
    CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me._SSTab1_TabPage1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Check7
    '
    Me.Check7.BackColor = System.Drawing.SystemColors.Control
    Me.Check7.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check7.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check7.Location = New System.Drawing.Point(680, 95)
    Me.Check7.Name = "Check7"
    Me.Check7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check7.Size = New System.Drawing.Size(17, 17)
    Me.Check7.TabIndex = 123
    Me.ToolTip1.SetToolTip(Me.Check7, "Non ricerca le registrazioni utilizzando la contropartita loco, usa solo il campo" & _
        " della sede amministrativa")
    Me.Check7.UseVisualStyleBackColor = False
    Me.Check7.Visible = False
    '
    'SSTab1
    '
    Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
    Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
    Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
    Me.SSTab1.Location = New System.Drawing.Point(4, 38)
    Me.SSTab1.Name = "SSTab1"
    Me.SSTab1.SelectedIndex = 0
    Me.SSTab1.Size = New System.Drawing.Size(924, 428)
    Me.SSTab1.TabIndex = 9
    '
    '_SSTab1_TabPage0
    '
    Me._SSTab1_TabPage0.Controls.Add(Me.Label11)
    Me._SSTab1_TabPage0.Controls.Add(Me.DCCoord)
    Me._SSTab1_TabPage0.Controls.Add(Me.Check3)
    Me._SSTab1_TabPage0.Controls.Add(Me.DcAreaBil)
    Me._SSTab1_TabPage0.Controls.Add(Me.DataProgetto)
    Me._SSTab1_TabPage0.Controls.Add(Me.DataSede)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label4)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label16)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label1)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label3)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label15)
    Me._SSTab1_TabPage0.Controls.Add(Me.LblSoloLoco)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label6)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label10)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label26)
    Me._SSTab1_TabPage0.Controls.Add(Me.DCDonor)
    Me._SSTab1_TabPage0.Controls.Add(Me.DCStato)
    Me._SSTab1_TabPage0.Controls.Add(Me.DataFine)
    Me._SSTab1_TabPage0.Controls.Add(Me.DataInizio)
    Me._SSTab1_TabPage0.Controls.Add(Me.SSTab2)
    Me._SSTab1_TabPage0.Controls.Add(Me.Check1)
    Me._SSTab1_TabPage0.Controls.Add(Me.Check7)
    Me._SSTab1_TabPage0.Controls.Add(Me.Label2)
    Me._SSTab1_TabPage0.Controls.Add(Me.Etichetta8)
    Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
    Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
    Me._SSTab1_TabPage0.Size = New System.Drawing.Size(916, 402)
    Me._SSTab1_TabPage0.TabIndex = 0
    Me._SSTab1_TabPage0.Text = "Trial Balances"
    '
    'Label11
    '
    Me.Label11.BackColor = System.Drawing.SystemColors.Control
    Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label11.Location = New System.Drawing.Point(521, 40)
    Me.Label11.Name = "Label11"
    Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label11.Size = New System.Drawing.Size(99, 15)
    Me.Label11.TabIndex = 128
    Me.Label11.Text = "Branch"
    Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Label11.Visible = False
    '
    'DCCoord
    '
    Me.DCCoord.FormattingEnabled = True
    Me.DCCoord.Location = New System.Drawing.Point(623, 37)
    Me.DCCoord.Name = "DCCoord"
    Me.DCCoord.Size = New System.Drawing.Size(153, 21)
    Me.DCCoord.TabIndex = 127
    Me.DCCoord.Visible = False
    '
    'Check3
    '
    Me.Check3.BackColor = System.Drawing.SystemColors.Control
    Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check3.Location = New System.Drawing.Point(449, 9)
    Me.Check3.Name = "Check3"
    Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check3.Size = New System.Drawing.Size(17, 17)
    Me.Check3.TabIndex = 10
    Me.Check3.UseVisualStyleBackColor = False
    '
    'DcAreaBil
    '
    Me.DcAreaBil.FormattingEnabled = True
    Me.DcAreaBil.Location = New System.Drawing.Point(623, 69)
    Me.DcAreaBil.Name = "DcAreaBil"
    Me.DcAreaBil.Size = New System.Drawing.Size(278, 21)
    Me.DcAreaBil.TabIndex = 125
    '
    'DataProgetto
    '
    Me.DataProgetto.FormattingEnabled = True
    Me.DataProgetto.Location = New System.Drawing.Point(67, 37)
    Me.DataProgetto.Name = "DataProgetto"
    Me.DataProgetto.Size = New System.Drawing.Size(240, 21)
    Me.DataProgetto.TabIndex = 2
    '
    'DataSede
    '
    Me.DataSede.FormattingEnabled = True
    Me.DataSede.Location = New System.Drawing.Point(67, 69)
    Me.DataSede.Name = "DataSede"
    Me.DataSede.Size = New System.Drawing.Size(153, 21)
    Me.DataSede.TabIndex = 4
    '
    'Label4
    '
    Me.Label4.BackColor = System.Drawing.SystemColors.Control
    Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label4.Location = New System.Drawing.Point(5, 72)
    Me.Label4.Name = "Label4"
    Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label4.Size = New System.Drawing.Size(49, 15)
    Me.Label4.TabIndex = 11
    Me.Label4.Text = "Branch"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label16
    '
    Me.Label16.BackColor = System.Drawing.SystemColors.Control
    Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label16.Location = New System.Drawing.Point(5, 10)
    Me.Label16.Name = "Label16"
    Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label16.Size = New System.Drawing.Size(56, 15)
    Me.Label16.TabIndex = 12
    Me.Label16.Text = "From"
    Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label1.Location = New System.Drawing.Point(159, 10)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(34, 15)
    Me.Label1.TabIndex = 13
    Me.Label1.Text = "To"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.SystemColors.Control
    Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label3.Location = New System.Drawing.Point(5, 40)
    Me.Label3.Name = "Label3"
    Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label3.Size = New System.Drawing.Size(65, 15)
    Me.Label3.TabIndex = 15
    Me.Label3.Text = "Project"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label15
    '
    Me.Label15.BackColor = System.Drawing.SystemColors.Control
    Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label15.Location = New System.Drawing.Point(308, 40)
    Me.Label15.Name = "Label15"
    Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label15.Size = New System.Drawing.Size(62, 15)
    Me.Label15.TabIndex = 57
    Me.Label15.Text = "Donor"
    Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'LblSoloLoco
    '
    Me.LblSoloLoco.BackColor = System.Drawing.SystemColors.Control
    Me.LblSoloLoco.Cursor = System.Windows.Forms.Cursors.Default
    Me.LblSoloLoco.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.LblSoloLoco.Location = New System.Drawing.Point(472, 10)
    Me.LblSoloLoco.Name = "LblSoloLoco"
    Me.LblSoloLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.LblSoloLoco.Size = New System.Drawing.Size(91, 15)
    Me.LblSoloLoco.TabIndex = 67
    Me.LblSoloLoco.Text = "Only Locally"
    Me.LblSoloLoco.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label6
    '
    Me.Label6.BackColor = System.Drawing.SystemColors.Control
    Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label6.Location = New System.Drawing.Point(720, 96)
    Me.Label6.Name = "Label6"
    Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label6.Size = New System.Drawing.Size(115, 15)
    Me.Label6.TabIndex = 69
    Me.Label6.Text = "Don't Use Field"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Label6.Visible = False
    '
    'Label10
    '
    Me.Label10.BackColor = System.Drawing.SystemColors.Control
    Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label10.Location = New System.Drawing.Point(497, 96)
    Me.Label10.Name = "Label10"
    Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label10.Size = New System.Drawing.Size(181, 15)
    Me.Label10.TabIndex = 124
    Me.Label10.Text = "Use field to identify Local recds"
    Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Label10.Visible = False
    '
    'Label26
    '
    Me.Label26.BackColor = System.Drawing.SystemColors.Control
    Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label26.Location = New System.Drawing.Point(472, 72)
    Me.Label26.Name = "Label26"
    Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label26.Size = New System.Drawing.Size(150, 15)
    Me.Label26.TabIndex = 126
    Me.Label26.Text = "Area Budgets Activities"
    Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'DCDonor
    '
    Me.DCDonor.FormattingEnabled = True
    Me.DCDonor.Location = New System.Drawing.Point(370, 37)
    Me.DCDonor.Name = "DCDonor"
    Me.DCDonor.Size = New System.Drawing.Size(145, 21)
    Me.DCDonor.TabIndex = 3
    '
    'DCStato
    '
    Me.DCStato.FormattingEnabled = True
    Me.DCStato.Location = New System.Drawing.Point(289, 69)
    Me.DCStato.Name = "DCStato"
    Me.DCStato.Size = New System.Drawing.Size(177, 21)
    Me.DCStato.TabIndex = 5
    '
    'DataFine
    '
    Me.DataFine.AcceptsReturn = True
    Me.DataFine.BackColor = System.Drawing.Color.White
    Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
    Me.DataFine.Location = New System.Drawing.Point(197, 7)
    Me.DataFine.MaxLength = 0
    Me.DataFine.Name = "DataFine"
    Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.DataFine.Size = New System.Drawing.Size(88, 20)
    Me.DataFine.TabIndex = 1
    Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'DataInizio
    '
    Me.DataInizio.AcceptsReturn = True
    Me.DataInizio.BackColor = System.Drawing.Color.White
    Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
    Me.DataInizio.Location = New System.Drawing.Point(67, 7)
    Me.DataInizio.MaxLength = 0
    Me.DataInizio.Name = "DataInizio"
    Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.DataInizio.Size = New System.Drawing.Size(88, 20)
    Me.DataInizio.TabIndex = 0
    Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'SSTab2
    '
    Me.SSTab2.Controls.Add(Me._SSTab2_TabPage0)
    Me.SSTab2.Controls.Add(Me._SSTab2_TabPage1)
    Me.SSTab2.Controls.Add(Me._SSTab2_TabPage2)
    Me.SSTab2.Controls.Add(Me._SSTab2_TabPage3)
    Me.SSTab2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.SSTab2.ItemSize = New System.Drawing.Size(42, 35)
    Me.SSTab2.Location = New System.Drawing.Point(4, 124)
    Me.SSTab2.Name = "SSTab2"
    Me.SSTab2.SelectedIndex = 0
    Me.SSTab2.Size = New System.Drawing.Size(897, 275)
    Me.SSTab2.TabIndex = 16
    '
    '_SSTab2_TabPage0
    '
    Me._SSTab2_TabPage0.Controls.Add(Me.Button11)
    Me._SSTab2_TabPage0.Controls.Add(Me.Label12)
    Me._SSTab2_TabPage0.Controls.Add(Me.CheckBox1)
    Me._SSTab2_TabPage0.Controls.Add(Me.Label5)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command66)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command56)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command63)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command73)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command11)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command62)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command84)
    Me._SSTab2_TabPage0.Controls.Add(Me.Command90)
    Me._SSTab2_TabPage0.Location = New System.Drawing.Point(4, 39)
    Me._SSTab2_TabPage0.Name = "_SSTab2_TabPage0"
    Me._SSTab2_TabPage0.Size = New System.Drawing.Size(889, 232)
    Me._SSTab2_TabPage0.TabIndex = 0
    Me._SSTab2_TabPage0.Text = "Trial Balance Agency Onlus"
    '
    'Button11
    '
    Me.Button11.BackColor = System.Drawing.SystemColors.Control
    Me.Button11.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button11.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
    Me.Button11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button11.Location = New System.Drawing.Point(637, 119)
    Me.Button11.Name = "Button11"
    Me.Button11.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button11.Size = New System.Drawing.Size(169, 65)
    Me.Button11.TabIndex = 147
    Me.Button11.Text = "L/A/Sub Account"
    Me.Button11.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button11.UseVisualStyleBackColor = False
    '
    'Label12
    '
    Me.Label12.BackColor = System.Drawing.SystemColors.Control
    Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label12.Location = New System.Drawing.Point(7, 132)
    Me.Label12.Name = "Label12"
    Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label12.Size = New System.Drawing.Size(74, 17)
    Me.Label12.TabIndex = 138
    Me.Label12.Text = "Use MCA"
    Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'CheckBox1
    '
    Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
    Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
    Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CheckBox1.Location = New System.Drawing.Point(36, 152)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CheckBox1.Size = New System.Drawing.Size(17, 17)
    Me.CheckBox1.TabIndex = 137
    Me.CheckBox1.UseVisualStyleBackColor = False
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Label5.Location = New System.Drawing.Point(224, 9)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(276, 24)
    Me.Label5.TabIndex = 136
    Me.Label5.Text = "Be patient, work in progress!"
    '
    'Command66
    '
    Me.Command66.BackColor = System.Drawing.SystemColors.Control
    Me.Command66.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command66.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command66.Image = CType(resources.GetObject("Command66.Image"), System.Drawing.Image)
    Me.Command66.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command66.Location = New System.Drawing.Point(267, 48)
    Me.Command66.Name = "Command66"
    Me.Command66.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command66.Size = New System.Drawing.Size(169, 65)
    Me.Command66.TabIndex = 17
    Me.Command66.Text = "Trial Balance"
    Me.Command66.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command66.UseVisualStyleBackColor = False
    '
    'Command56
    '
    Me.Command56.BackColor = System.Drawing.SystemColors.Control
    Me.Command56.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command56.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command56.Image = CType(resources.GetObject("Command56.Image"), System.Drawing.Image)
    Me.Command56.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command56.Location = New System.Drawing.Point(452, 48)
    Me.Command56.Name = "Command56"
    Me.Command56.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command56.Size = New System.Drawing.Size(169, 65)
    Me.Command56.TabIndex = 19
    Me.Command56.Text = "Project"
    Me.Command56.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command56.UseVisualStyleBackColor = False
    '
    'Command63
    '
    Me.Command63.BackColor = System.Drawing.SystemColors.Control
    Me.Command63.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command63.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command63.Image = CType(resources.GetObject("Command63.Image"), System.Drawing.Image)
    Me.Command63.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command63.Location = New System.Drawing.Point(742, 21)
    Me.Command63.Name = "Command63"
    Me.Command63.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command63.Size = New System.Drawing.Size(69, 65)
    Me.Command63.TabIndex = 23
    Me.Command63.Text = "Records Trial Bal."
    Me.Command63.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command63.UseVisualStyleBackColor = False
    Me.Command63.Visible = False
    '
    'Command73
    '
    Me.Command73.BackColor = System.Drawing.SystemColors.Control
    Me.Command73.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command73.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command73.Image = CType(resources.GetObject("Command73.Image"), System.Drawing.Image)
    Me.Command73.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command73.Location = New System.Drawing.Point(82, 48)
    Me.Command73.Name = "Command73"
    Me.Command73.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command73.Size = New System.Drawing.Size(169, 65)
    Me.Command73.TabIndex = 58
    Me.Command73.Text = "Trial B. Projects"
    Me.Command73.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command73.UseVisualStyleBackColor = False
    '
    'Command11
    '
    Me.Command11.BackColor = System.Drawing.SystemColors.Control
    Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
    Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command11.Location = New System.Drawing.Point(796, 21)
    Me.Command11.Name = "Command11"
    Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command11.Size = New System.Drawing.Size(69, 65)
    Me.Command11.TabIndex = 59
    Me.Command11.Text = "Opposite Sections"
    Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command11.UseVisualStyleBackColor = False
    Me.Command11.Visible = False
    '
    'Command62
    '
    Me.Command62.BackColor = System.Drawing.SystemColors.Control
    Me.Command62.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command62.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command62.Image = CType(resources.GetObject("Command62.Image"), System.Drawing.Image)
    Me.Command62.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command62.Location = New System.Drawing.Point(267, 119)
    Me.Command62.Name = "Command62"
    Me.Command62.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command62.Size = New System.Drawing.Size(169, 65)
    Me.Command62.TabIndex = 64
    Me.Command62.Text = "L/A/S.Account Currency"
    Me.Command62.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command62.UseVisualStyleBackColor = False
    '
    'Command84
    '
    Me.Command84.BackColor = System.Drawing.SystemColors.Control
    Me.Command84.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command84.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command84.Image = CType(resources.GetObject("Command84.Image"), System.Drawing.Image)
    Me.Command84.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command84.Location = New System.Drawing.Point(82, 119)
    Me.Command84.Name = "Command84"
    Me.Command84.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command84.Size = New System.Drawing.Size(169, 65)
    Me.Command84.TabIndex = 128
    Me.Command84.Text = "Ledger Account Sub Account"
    Me.Command84.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command84.UseVisualStyleBackColor = False
    '
    'Command90
    '
    Me.Command90.BackColor = System.Drawing.SystemColors.Control
    Me.Command90.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command90.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command90.Image = CType(resources.GetObject("Command90.Image"), System.Drawing.Image)
    Me.Command90.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command90.Location = New System.Drawing.Point(452, 119)
    Me.Command90.Name = "Command90"
    Me.Command90.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command90.Size = New System.Drawing.Size(169, 65)
    Me.Command90.TabIndex = 134
    Me.Command90.Text = "Detail Movements"
    Me.Command90.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command90.UseVisualStyleBackColor = False
    '
    '_SSTab2_TabPage1
    '
    Me._SSTab2_TabPage1.Controls.Add(Me.CheckCD)
    Me._SSTab2_TabPage1.Controls.Add(Me.Button10)
    Me._SSTab2_TabPage1.Controls.Add(Me.Button5)
    Me._SSTab2_TabPage1.Controls.Add(Me.Button2)
    Me._SSTab2_TabPage1.Controls.Add(Me.Label13)
    Me._SSTab2_TabPage1.Controls.Add(Me.Button1)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command58)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command95)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command93)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command94)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command81)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command85)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command3)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command69)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command52)
    Me._SSTab2_TabPage1.Controls.Add(Me.Command91)
    Me._SSTab2_TabPage1.Location = New System.Drawing.Point(4, 39)
    Me._SSTab2_TabPage1.Name = "_SSTab2_TabPage1"
    Me._SSTab2_TabPage1.Size = New System.Drawing.Size(889, 232)
    Me._SSTab2_TabPage1.TabIndex = 1
    Me._SSTab2_TabPage1.Text = "Int. Acc. Std."
    '
    'CheckCD
    '
    Me.CheckCD.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.CheckCD.Cursor = System.Windows.Forms.Cursors.Default
    Me.CheckCD.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CheckCD.Location = New System.Drawing.Point(164, 28)
    Me.CheckCD.Margin = New System.Windows.Forms.Padding(4)
    Me.CheckCD.Name = "CheckCD"
    Me.CheckCD.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CheckCD.Size = New System.Drawing.Size(24, 16)
    Me.CheckCD.TabIndex = 129
    Me.CheckCD.UseVisualStyleBackColor = False
    '
    'Button10
    '
    Me.Button10.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Button10.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button10.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
    Me.Button10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button10.Location = New System.Drawing.Point(443, 118)
    Me.Button10.Name = "Button10"
    Me.Button10.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button10.Size = New System.Drawing.Size(146, 65)
    Me.Button10.TabIndex = 146
    Me.Button10.Text = "L/A/Sub Account"
    Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button10.UseVisualStyleBackColor = False
    '
    'Button5
    '
    Me.Button5.BackColor = System.Drawing.SystemColors.Control
    Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
    Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button5.Location = New System.Drawing.Point(737, 47)
    Me.Button5.Name = "Button5"
    Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button5.Size = New System.Drawing.Size(146, 65)
    Me.Button5.TabIndex = 145
    Me.Button5.Text = "Flows By Donor"
    Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button5.UseVisualStyleBackColor = False
    '
    'Button2
    '
    Me.Button2.BackColor = System.Drawing.SystemColors.Control
    Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
    Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button2.Location = New System.Drawing.Point(591, 118)
    Me.Button2.Name = "Button2"
    Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button2.Size = New System.Drawing.Size(146, 65)
    Me.Button2.TabIndex = 144
    Me.Button2.Text = "Bal. and CAccounts"
    Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button2.UseVisualStyleBackColor = False
    '
    'Label13
    '
    Me.Label13.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label13.Location = New System.Drawing.Point(4, 28)
    Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label13.Name = "Label13"
    Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label13.Size = New System.Drawing.Size(160, 16)
    Me.Label13.TabIndex = 130
    Me.Label13.Text = "Direct/Indirect Costs"
    Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Button1
    '
    Me.Button1.BackColor = System.Drawing.SystemColors.Control
    Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
    Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button1.Location = New System.Drawing.Point(737, 118)
    Me.Button1.Name = "Button1"
    Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button1.Size = New System.Drawing.Size(146, 65)
    Me.Button1.TabIndex = 143
    Me.Button1.Text = "Account + C/Accounts"
    Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button1.UseVisualStyleBackColor = False
    '
    'Command58
    '
    Me.Command58.BackColor = System.Drawing.SystemColors.Control
    Me.Command58.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command58.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command58.Image = CType(resources.GetObject("Command58.Image"), System.Drawing.Image)
    Me.Command58.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command58.Location = New System.Drawing.Point(728, 137)
    Me.Command58.Name = "Command58"
    Me.Command58.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command58.Size = New System.Drawing.Size(157, 65)
    Me.Command58.TabIndex = 60
    Me.Command58.Text = "Opposite Sections"
    Me.Command58.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command58.UseVisualStyleBackColor = False
    Me.Command58.Visible = False
    '
    'Command95
    '
    Me.Command95.BackColor = System.Drawing.SystemColors.Control
    Me.Command95.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command95.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command95.Image = CType(resources.GetObject("Command95.Image"), System.Drawing.Image)
    Me.Command95.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command95.Location = New System.Drawing.Point(591, 47)
    Me.Command95.Name = "Command95"
    Me.Command95.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command95.Size = New System.Drawing.Size(146, 65)
    Me.Command95.TabIndex = 142
    Me.Command95.Text = "Audit"
    Me.Command95.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command95.UseVisualStyleBackColor = False
    '
    'Command93
    '
    Me.Command93.BackColor = System.Drawing.SystemColors.Control
    Me.Command93.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command93.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command93.Image = CType(resources.GetObject("Command93.Image"), System.Drawing.Image)
    Me.Command93.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command93.Location = New System.Drawing.Point(443, 47)
    Me.Command93.Name = "Command93"
    Me.Command93.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command93.Size = New System.Drawing.Size(146, 65)
    Me.Command93.TabIndex = 140
    Me.Command93.Text = "Complete by projects"
    Me.Command93.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command93.UseVisualStyleBackColor = False
    '
    'Command94
    '
    Me.Command94.BackColor = System.Drawing.SystemColors.Control
    Me.Command94.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command94.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command94.Image = CType(resources.GetObject("Command94.Image"), System.Drawing.Image)
    Me.Command94.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command94.Location = New System.Drawing.Point(728, -17)
    Me.Command94.Name = "Command94"
    Me.Command94.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command94.Size = New System.Drawing.Size(157, 65)
    Me.Command94.TabIndex = 141
    Me.Command94.Text = "Debitors/Creditors"
    Me.Command94.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command94.UseVisualStyleBackColor = False
    Me.Command94.Visible = False
    '
    'Command81
    '
    Me.Command81.BackColor = System.Drawing.SystemColors.Control
    Me.Command81.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command81.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command81.Image = CType(resources.GetObject("Command81.Image"), System.Drawing.Image)
    Me.Command81.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command81.Location = New System.Drawing.Point(150, 47)
    Me.Command81.Name = "Command81"
    Me.Command81.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command81.Size = New System.Drawing.Size(146, 65)
    Me.Command81.TabIndex = 50
    Me.Command81.Text = "Trial Balance"
    Me.Command81.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command81.UseVisualStyleBackColor = False
    '
    'Command85
    '
    Me.Command85.BackColor = System.Drawing.SystemColors.Control
    Me.Command85.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command85.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command85.Image = CType(resources.GetObject("Command85.Image"), System.Drawing.Image)
    Me.Command85.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command85.Location = New System.Drawing.Point(296, 47)
    Me.Command85.Name = "Command85"
    Me.Command85.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command85.Size = New System.Drawing.Size(146, 65)
    Me.Command85.TabIndex = 52
    Me.Command85.Text = "Project"
    Me.Command85.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command85.UseVisualStyleBackColor = False
    '
    'Command3
    '
    Me.Command3.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
    Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command3.Location = New System.Drawing.Point(4, 47)
    Me.Command3.Name = "Command3"
    Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command3.Size = New System.Drawing.Size(146, 65)
    Me.Command3.TabIndex = 61
    Me.Command3.Text = "Trial B. Projects"
    Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command3.UseVisualStyleBackColor = False
    '
    'Command69
    '
    Me.Command69.BackColor = System.Drawing.SystemColors.Control
    Me.Command69.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command69.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command69.Image = CType(resources.GetObject("Command69.Image"), System.Drawing.Image)
    Me.Command69.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command69.Location = New System.Drawing.Point(150, 118)
    Me.Command69.Name = "Command69"
    Me.Command69.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command69.Size = New System.Drawing.Size(146, 65)
    Me.Command69.TabIndex = 65
    Me.Command69.Text = "L/A/S.Account Currency"
    Me.Command69.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command69.UseVisualStyleBackColor = False
    '
    'Command52
    '
    Me.Command52.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Command52.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command52.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command52.Image = CType(resources.GetObject("Command52.Image"), System.Drawing.Image)
    Me.Command52.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command52.Location = New System.Drawing.Point(4, 118)
    Me.Command52.Name = "Command52"
    Me.Command52.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command52.Size = New System.Drawing.Size(146, 65)
    Me.Command52.TabIndex = 127
    Me.Command52.Text = "L/A/Sub Account"
    Me.Command52.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command52.UseVisualStyleBackColor = False
    '
    'Command91
    '
    Me.Command91.BackColor = System.Drawing.SystemColors.Control
    Me.Command91.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command91.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command91.Image = CType(resources.GetObject("Command91.Image"), System.Drawing.Image)
    Me.Command91.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command91.Location = New System.Drawing.Point(296, 118)
    Me.Command91.Name = "Command91"
    Me.Command91.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command91.Size = New System.Drawing.Size(146, 65)
    Me.Command91.TabIndex = 135
    Me.Command91.Text = "Detail Movements"
    Me.Command91.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command91.UseVisualStyleBackColor = False
    '
    '_SSTab2_TabPage2
    '
    Me._SSTab2_TabPage2.Controls.Add(Me.Button7)
    Me._SSTab2_TabPage2.Controls.Add(Me.Button6)
    Me._SSTab2_TabPage2.Controls.Add(Me.Button4)
    Me._SSTab2_TabPage2.Controls.Add(Me.Etichetta14)
    Me._SSTab2_TabPage2.Controls.Add(Me.Label9)
    Me._SSTab2_TabPage2.Controls.Add(Me.Label8)
    Me._SSTab2_TabPage2.Controls.Add(Me.Label7)
    Me._SSTab2_TabPage2.Controls.Add(Me.Option3)
    Me._SSTab2_TabPage2.Controls.Add(Me.Option5)
    Me._SSTab2_TabPage2.Controls.Add(Me.Option1)
    Me._SSTab2_TabPage2.Controls.Add(Me.Option4)
    Me._SSTab2_TabPage2.Controls.Add(Me.Option7)
    Me._SSTab2_TabPage2.Controls.Add(Me.Check4)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command70)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command71)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command78)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command79)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command80)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command83)
    Me._SSTab2_TabPage2.Controls.Add(Me.Check5)
    Me._SSTab2_TabPage2.Controls.Add(Me.Check6)
    Me._SSTab2_TabPage2.Controls.Add(Me.Check8)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command89)
    Me._SSTab2_TabPage2.Controls.Add(Me.Command92)
    Me._SSTab2_TabPage2.Controls.Add(Me.Label23)
    Me._SSTab2_TabPage2.Controls.Add(Me.DCValute)
    Me._SSTab2_TabPage2.Location = New System.Drawing.Point(4, 39)
    Me._SSTab2_TabPage2.Name = "_SSTab2_TabPage2"
    Me._SSTab2_TabPage2.Size = New System.Drawing.Size(889, 232)
    Me._SSTab2_TabPage2.TabIndex = 2
    Me._SSTab2_TabPage2.Text = "Trial B. Fields"
    '
    'Button7
    '
    Me.Button7.BackColor = System.Drawing.SystemColors.Control
    Me.Button7.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button7.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
    Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button7.Location = New System.Drawing.Point(610, 110)
    Me.Button7.Name = "Button7"
    Me.Button7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button7.Size = New System.Drawing.Size(120, 55)
    Me.Button7.TabIndex = 139
    Me.Button7.Text = "Proj. by Donor"
    Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button7.UseVisualStyleBackColor = False
    '
    'Button6
    '
    Me.Button6.BackColor = System.Drawing.SystemColors.Control
    Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
    Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button6.Location = New System.Drawing.Point(471, 110)
    Me.Button6.Name = "Button6"
    Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button6.Size = New System.Drawing.Size(120, 55)
    Me.Button6.TabIndex = 138
    Me.Button6.Text = "Flows by Donor"
    Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button6.UseVisualStyleBackColor = False
    '
    'Button4
    '
    Me.Button4.BackColor = System.Drawing.SystemColors.Control
    Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
    Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button4.Location = New System.Drawing.Point(752, 172)
    Me.Button4.Name = "Button4"
    Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button4.Size = New System.Drawing.Size(120, 55)
    Me.Button4.TabIndex = 137
    Me.Button4.Text = "L/A/S Donor"
    Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button4.UseVisualStyleBackColor = False
    Me.Button4.Visible = False
    '
    'Etichetta14
    '
    Me.Etichetta14.AutoSize = True
    Me.Etichetta14.BackColor = System.Drawing.SystemColors.Control
    Me.Etichetta14.Cursor = System.Windows.Forms.Cursors.Default
    Me.Etichetta14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Etichetta14.Location = New System.Drawing.Point(3, 12)
    Me.Etichetta14.Name = "Etichetta14"
    Me.Etichetta14.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Etichetta14.Size = New System.Drawing.Size(49, 13)
    Me.Etichetta14.TabIndex = 109
    Me.Etichetta14.Text = "Currency"
    '
    'Label9
    '
    Me.Label9.BackColor = System.Drawing.SystemColors.Control
    Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label9.Location = New System.Drawing.Point(173, 148)
    Me.Label9.Name = "Label9"
    Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label9.Size = New System.Drawing.Size(129, 17)
    Me.Label9.TabIndex = 120
    Me.Label9.Text = "Detail by Branch"
    '
    'Label8
    '
    Me.Label8.BackColor = System.Drawing.SystemColors.Control
    Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label8.Location = New System.Drawing.Point(173, 130)
    Me.Label8.Name = "Label8"
    Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label8.Size = New System.Drawing.Size(129, 17)
    Me.Label8.TabIndex = 121
    Me.Label8.Text = "Detail Projects"
    '
    'Label7
    '
    Me.Label7.BackColor = System.Drawing.SystemColors.Control
    Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label7.Location = New System.Drawing.Point(173, 112)
    Me.Label7.Name = "Label7"
    Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label7.Size = New System.Drawing.Size(128, 17)
    Me.Label7.TabIndex = 122
    Me.Label7.Text = "Detail Counts"
    Me.Label7.Visible = False
    '
    'Option3
    '
    Me.Option3.BackColor = System.Drawing.SystemColors.Control
    Me.Option3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.Option3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Option3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Option3.Location = New System.Drawing.Point(2, 93)
    Me.Option3.Name = "Option3"
    Me.Option3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Option3.Size = New System.Drawing.Size(165, 18)
    Me.Option3.TabIndex = 101
    Me.Option3.Text = "Use Report Date"
    Me.Option3.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Option3.UseVisualStyleBackColor = False
    Me.Option3.Visible = False
    '
    'Option5
    '
    Me.Option5.BackColor = System.Drawing.SystemColors.Control
    Me.Option5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.Option5.Checked = True
    Me.Option5.Cursor = System.Windows.Forms.Cursors.Default
    Me.Option5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Option5.Location = New System.Drawing.Point(2, 75)
    Me.Option5.Name = "Option5"
    Me.Option5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Option5.Size = New System.Drawing.Size(165, 18)
    Me.Option5.TabIndex = 102
    Me.Option5.TabStop = True
    Me.Option5.Text = "Use Summary Date"
    Me.Option5.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Option5.UseVisualStyleBackColor = False
    Me.Option5.Visible = False
    '
    'Option1
    '
    Me.Option1.BackColor = System.Drawing.SystemColors.Control
    Me.Option1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Option1.Location = New System.Drawing.Point(3, 111)
    Me.Option1.Name = "Option1"
    Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Option1.Size = New System.Drawing.Size(165, 18)
    Me.Option1.TabIndex = 103
    Me.Option1.TabStop = True
    Me.Option1.Text = "Use InforEuro"
    Me.Option1.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Option1.UseVisualStyleBackColor = False
    '
    'Option4
    '
    Me.Option4.BackColor = System.Drawing.SystemColors.Control
    Me.Option4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Option4.Location = New System.Drawing.Point(3, 129)
    Me.Option4.Name = "Option4"
    Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Option4.Size = New System.Drawing.Size(165, 18)
    Me.Option4.TabIndex = 104
    Me.Option4.TabStop = True
    Me.Option4.Text = "Use OER"
    Me.Option4.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Option4.UseVisualStyleBackColor = False
    '
    'Option7
    '
    Me.Option7.BackColor = System.Drawing.SystemColors.Control
    Me.Option7.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.Option7.Cursor = System.Windows.Forms.Cursors.Default
    Me.Option7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Option7.Location = New System.Drawing.Point(3, 147)
    Me.Option7.Name = "Option7"
    Me.Option7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Option7.Size = New System.Drawing.Size(165, 18)
    Me.Option7.TabIndex = 105
    Me.Option7.TabStop = True
    Me.Option7.Text = "Use UN Rates"
    Me.Option7.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Option7.UseVisualStyleBackColor = False
    '
    'Check4
    '
    Me.Check4.BackColor = System.Drawing.SystemColors.Control
    Me.Check4.Checked = True
    Me.Check4.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Check4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check4.Location = New System.Drawing.Point(151, 52)
    Me.Check4.Name = "Check4"
    Me.Check4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check4.Size = New System.Drawing.Size(17, 17)
    Me.Check4.TabIndex = 107
    Me.Check4.UseVisualStyleBackColor = False
    Me.Check4.Visible = False
    '
    'Command70
    '
    Me.Command70.BackColor = System.Drawing.SystemColors.Control
    Me.Command70.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command70.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command70.Image = CType(resources.GetObject("Command70.Image"), System.Drawing.Image)
    Me.Command70.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command70.Location = New System.Drawing.Point(471, 171)
    Me.Command70.Name = "Command70"
    Me.Command70.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command70.Size = New System.Drawing.Size(120, 55)
    Me.Command70.TabIndex = 110
    Me.Command70.Text = "Records Trial Bal."
    Me.Command70.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command70.UseVisualStyleBackColor = False
    Me.Command70.Visible = False
    '
    'Command71
    '
    Me.Command71.BackColor = System.Drawing.SystemColors.Control
    Me.Command71.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command71.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command71.Image = CType(resources.GetObject("Command71.Image"), System.Drawing.Image)
    Me.Command71.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command71.Location = New System.Drawing.Point(332, 42)
    Me.Command71.Name = "Command71"
    Me.Command71.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command71.Size = New System.Drawing.Size(120, 55)
    Me.Command71.TabIndex = 111
    Me.Command71.Text = "Trial B. Projects"
    Me.Command71.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command71.UseVisualStyleBackColor = False
    '
    'Command78
    '
    Me.Command78.BackColor = System.Drawing.SystemColors.Control
    Me.Command78.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command78.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command78.Image = CType(resources.GetObject("Command78.Image"), System.Drawing.Image)
    Me.Command78.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command78.Location = New System.Drawing.Point(17, 174)
    Me.Command78.Name = "Command78"
    Me.Command78.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command78.Size = New System.Drawing.Size(120, 55)
    Me.Command78.TabIndex = 113
    Me.Command78.Text = "Trial Balance"
    Me.Command78.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command78.UseVisualStyleBackColor = False
    Me.Command78.Visible = False
    '
    'Command79
    '
    Me.Command79.BackColor = System.Drawing.SystemColors.Control
    Me.Command79.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command79.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command79.Image = CType(resources.GetObject("Command79.Image"), System.Drawing.Image)
    Me.Command79.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command79.Location = New System.Drawing.Point(471, 42)
    Me.Command79.Name = "Command79"
    Me.Command79.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command79.Size = New System.Drawing.Size(120, 55)
    Me.Command79.TabIndex = 114
    Me.Command79.Text = "Project/Currency"
    Me.Command79.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command79.UseVisualStyleBackColor = False
    '
    'Command80
    '
    Me.Command80.BackColor = System.Drawing.SystemColors.Control
    Me.Command80.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command80.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command80.Image = CType(resources.GetObject("Command80.Image"), System.Drawing.Image)
    Me.Command80.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command80.Location = New System.Drawing.Point(610, 42)
    Me.Command80.Name = "Command80"
    Me.Command80.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command80.Size = New System.Drawing.Size(120, 55)
    Me.Command80.TabIndex = 115
    Me.Command80.Text = "M/S/C with currency"
    Me.Command80.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command80.UseVisualStyleBackColor = False
    '
    'Command83
    '
    Me.Command83.BackColor = System.Drawing.SystemColors.Control
    Me.Command83.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command83.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command83.Image = CType(resources.GetObject("Command83.Image"), System.Drawing.Image)
    Me.Command83.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command83.Location = New System.Drawing.Point(332, 110)
    Me.Command83.Name = "Command83"
    Me.Command83.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command83.Size = New System.Drawing.Size(120, 55)
    Me.Command83.TabIndex = 116
    Me.Command83.Text = "Currency Flows"
    Me.Command83.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command83.UseVisualStyleBackColor = False
    '
    'Check5
    '
    Me.Check5.BackColor = System.Drawing.SystemColors.Control
    Me.Check5.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check5.Location = New System.Drawing.Point(308, 149)
    Me.Check5.Name = "Check5"
    Me.Check5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check5.Size = New System.Drawing.Size(17, 17)
    Me.Check5.TabIndex = 117
    Me.Check5.UseVisualStyleBackColor = False
    '
    'Check6
    '
    Me.Check6.BackColor = System.Drawing.SystemColors.Control
    Me.Check6.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check6.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check6.Location = New System.Drawing.Point(308, 131)
    Me.Check6.Name = "Check6"
    Me.Check6.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check6.Size = New System.Drawing.Size(17, 17)
    Me.Check6.TabIndex = 118
    Me.Check6.UseVisualStyleBackColor = False
    '
    'Check8
    '
    Me.Check8.BackColor = System.Drawing.SystemColors.Control
    Me.Check8.Checked = True
    Me.Check8.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Check8.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check8.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check8.Location = New System.Drawing.Point(308, 113)
    Me.Check8.Name = "Check8"
    Me.Check8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check8.Size = New System.Drawing.Size(17, 17)
    Me.Check8.TabIndex = 119
    Me.Check8.UseVisualStyleBackColor = False
    Me.Check8.Visible = False
    '
    'Command89
    '
    Me.Command89.BackColor = System.Drawing.SystemColors.Control
    Me.Command89.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command89.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command89.Image = CType(resources.GetObject("Command89.Image"), System.Drawing.Image)
    Me.Command89.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command89.Location = New System.Drawing.Point(749, 110)
    Me.Command89.Name = "Command89"
    Me.Command89.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command89.Size = New System.Drawing.Size(120, 55)
    Me.Command89.TabIndex = 133
    Me.Command89.Text = "Detail Movements"
    Me.Command89.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command89.UseVisualStyleBackColor = False
    '
    'Command92
    '
    Me.Command92.BackColor = System.Drawing.SystemColors.Control
    Me.Command92.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command92.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command92.Image = CType(resources.GetObject("Command92.Image"), System.Drawing.Image)
    Me.Command92.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command92.Location = New System.Drawing.Point(332, 172)
    Me.Command92.Name = "Command92"
    Me.Command92.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command92.Size = New System.Drawing.Size(120, 55)
    Me.Command92.TabIndex = 136
    Me.Command92.Text = "Audit in Curr"
    Me.Command92.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command92.UseVisualStyleBackColor = False
    Me.Command92.Visible = False
    '
    'Label23
    '
    Me.Label23.BackColor = System.Drawing.SystemColors.Control
    Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label23.Location = New System.Drawing.Point(3, 51)
    Me.Label23.Name = "Label23"
    Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label23.Size = New System.Drawing.Size(154, 18)
    Me.Label23.TabIndex = 108
    Me.Label23.Text = "Use Doc. Date"
    Me.Label23.Visible = False
    '
    'DCValute
    '
    Me.DCValute.FormattingEnabled = True
    Me.DCValute.Location = New System.Drawing.Point(77, 12)
    Me.DCValute.Name = "DCValute"
    Me.DCValute.Size = New System.Drawing.Size(73, 21)
    Me.DCValute.TabIndex = 106
    '
    '_SSTab2_TabPage3
    '
    Me._SSTab2_TabPage3.Controls.Add(Me.DataGrid1)
    Me._SSTab2_TabPage3.Controls.Add(Me.Command15)
    Me._SSTab2_TabPage3.Controls.Add(Me.Command14)
    Me._SSTab2_TabPage3.Controls.Add(Me.Command38)
    Me._SSTab2_TabPage3.Controls.Add(Me.ComContab3)
    Me._SSTab2_TabPage3.Controls.Add(Me.Command48)
    Me._SSTab2_TabPage3.Controls.Add(Me.Command75)
    Me._SSTab2_TabPage3.Location = New System.Drawing.Point(4, 39)
    Me._SSTab2_TabPage3.Name = "_SSTab2_TabPage3"
    Me._SSTab2_TabPage3.Size = New System.Drawing.Size(889, 232)
    Me._SSTab2_TabPage3.TabIndex = 3
    Me._SSTab2_TabPage3.Text = "Processing and Views"
    '
    'DataGrid1
    '
    Me.DataGrid1.AllowUserToAddRows = False
    Me.DataGrid1.AllowUserToDeleteRows = False
    Me.DataGrid1.AllowUserToOrderColumns = True
    Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
    Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
    Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.DataGrid1.ColumnHeadersHeight = 29
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
    Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.DataGrid1.Location = New System.Drawing.Point(4, 9)
    Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
    Me.DataGrid1.Name = "DataGrid1"
    Me.DataGrid1.ReadOnly = True
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
    Me.DataGrid1.RowHeadersWidth = 51
    Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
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
    Me.DataGrid1.Size = New System.Drawing.Size(437, 214)
    Me.DataGrid1.StandardTab = True
    Me.DataGrid1.TabIndex = 101
    Me.DataGrid1.TabStop = False
    Me.DataGrid1.VirtualMode = True
    '
    'Command15
    '
    Me.Command15.BackColor = System.Drawing.SystemColors.Control
    Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
    Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command15.Location = New System.Drawing.Point(744, 43)
    Me.Command15.Name = "Command15"
    Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command15.Size = New System.Drawing.Size(131, 57)
    Me.Command15.TabIndex = 90
    Me.Command15.Text = "Accounts with C/A"
    Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command15.UseVisualStyleBackColor = False
    '
    'Command14
    '
    Me.Command14.BackColor = System.Drawing.SystemColors.Control
    Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command14.Image = CType(resources.GetObject("Command14.Image"), System.Drawing.Image)
    Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command14.Location = New System.Drawing.Point(607, 43)
    Me.Command14.Name = "Command14"
    Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command14.Size = New System.Drawing.Size(131, 57)
    Me.Command14.TabIndex = 91
    Me.Command14.Text = "Accounts"
    Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command14.UseVisualStyleBackColor = False
    '
    'Command38
    '
    Me.Command38.BackColor = System.Drawing.SystemColors.Control
    Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command38.Image = CType(resources.GetObject("Command38.Image"), System.Drawing.Image)
    Me.Command38.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command38.Location = New System.Drawing.Point(744, 133)
    Me.Command38.Name = "Command38"
    Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command38.Size = New System.Drawing.Size(131, 57)
    Me.Command38.TabIndex = 92
    Me.Command38.Text = "Balances Monthly Liquidity"
    Me.Command38.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command38.UseVisualStyleBackColor = False
    '
    'ComContab3
    '
    Me.ComContab3.BackColor = System.Drawing.SystemColors.Control
    Me.ComContab3.Cursor = System.Windows.Forms.Cursors.Default
    Me.ComContab3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ComContab3.Image = CType(resources.GetObject("ComContab3.Image"), System.Drawing.Image)
    Me.ComContab3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.ComContab3.Location = New System.Drawing.Point(470, 42)
    Me.ComContab3.Name = "ComContab3"
    Me.ComContab3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ComContab3.Size = New System.Drawing.Size(131, 57)
    Me.ComContab3.TabIndex = 95
    Me.ComContab3.Text = "Trial Balances"
    Me.ComContab3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.ComContab3.UseVisualStyleBackColor = False
    Me.ComContab3.Visible = False
    '
    'Command48
    '
    Me.Command48.BackColor = System.Drawing.SystemColors.Control
    Me.Command48.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command48.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command48.Image = CType(resources.GetObject("Command48.Image"), System.Drawing.Image)
    Me.Command48.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command48.Location = New System.Drawing.Point(607, 134)
    Me.Command48.Name = "Command48"
    Me.Command48.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command48.Size = New System.Drawing.Size(131, 57)
    Me.Command48.TabIndex = 97
    Me.Command48.Text = "Trial Balances Att."
    Me.Command48.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command48.UseVisualStyleBackColor = False
    '
    'Command75
    '
    Me.Command75.BackColor = System.Drawing.SystemColors.Control
    Me.Command75.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command75.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command75.Image = CType(resources.GetObject("Command75.Image"), System.Drawing.Image)
    Me.Command75.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command75.Location = New System.Drawing.Point(470, 134)
    Me.Command75.Name = "Command75"
    Me.Command75.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command75.Size = New System.Drawing.Size(131, 57)
    Me.Command75.TabIndex = 100
    Me.Command75.Text = "Cash Flow"
    Me.Command75.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command75.UseVisualStyleBackColor = False
    '
    'Check1
    '
    Me.Check1.BackColor = System.Drawing.SystemColors.Control
    Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Check1.Location = New System.Drawing.Point(569, 9)
    Me.Check1.Name = "Check1"
    Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Check1.Size = New System.Drawing.Size(17, 17)
    Me.Check1.TabIndex = 66
    Me.Check1.UseVisualStyleBackColor = False
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Label2.Location = New System.Drawing.Point(292, 10)
    Me.Label2.Name = "Label2"
    Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label2.Size = New System.Drawing.Size(157, 15)
    Me.Label2.TabIndex = 14
    Me.Label2.Text = "Opening Records Only "
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Etichetta8
    '
    Me.Etichetta8.AutoSize = True
    Me.Etichetta8.BackColor = System.Drawing.SystemColors.Control
    Me.Etichetta8.Cursor = System.Windows.Forms.Cursors.Default
    Me.Etichetta8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Etichetta8.Location = New System.Drawing.Point(234, 73)
    Me.Etichetta8.Name = "Etichetta8"
    Me.Etichetta8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Etichetta8.Size = New System.Drawing.Size(43, 13)
    Me.Etichetta8.TabIndex = 56
    Me.Etichetta8.Text = "Country"
    Me.Etichetta8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    '_SSTab1_TabPage1
    '
    Me._SSTab1_TabPage1.Controls.Add(Me.Button3)
    Me._SSTab1_TabPage1.Controls.Add(Me.Command41)
    Me._SSTab1_TabPage1.Controls.Add(Me.Button8)
    Me._SSTab1_TabPage1.Controls.Add(Me.Command35)
    Me._SSTab1_TabPage1.Controls.Add(Me.Command37)
    Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
    Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
    Me._SSTab1_TabPage1.Size = New System.Drawing.Size(916, 402)
    Me._SSTab1_TabPage1.TabIndex = 1
    Me._SSTab1_TabPage1.Text = "Analysis by Project"
    '
    'Button3
    '
    Me.Button3.BackColor = System.Drawing.SystemColors.Control
    Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
    Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button3.Location = New System.Drawing.Point(286, 187)
    Me.Button3.Name = "Button3"
    Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button3.Size = New System.Drawing.Size(153, 73)
    Me.Button3.TabIndex = 44
    Me.Button3.Text = "Project Budgets"
    Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button3.UseVisualStyleBackColor = False
    '
    'Command41
    '
    Me.Command41.BackColor = System.Drawing.SystemColors.Control
    Me.Command41.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command41.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command41.Image = CType(resources.GetObject("Command41.Image"), System.Drawing.Image)
    Me.Command41.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command41.Location = New System.Drawing.Point(644, 99)
    Me.Command41.Name = "Command41"
    Me.Command41.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command41.Size = New System.Drawing.Size(153, 73)
    Me.Command41.TabIndex = 43
    Me.Command41.Text = "AICS"
    Me.Command41.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command41.UseVisualStyleBackColor = False
    '
    'Button8
    '
    Me.Button8.BackColor = System.Drawing.SystemColors.Control
    Me.Button8.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button8.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
    Me.Button8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button8.Location = New System.Drawing.Point(465, 99)
    Me.Button8.Name = "Button8"
    Me.Button8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button8.Size = New System.Drawing.Size(153, 73)
    Me.Button8.TabIndex = 41
    Me.Button8.Text = "Total Projects Year"
    Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Button8.UseVisualStyleBackColor = False
    '
    'Command35
    '
    Me.Command35.BackColor = System.Drawing.SystemColors.Control
    Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
    Me.Command35.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command35.Location = New System.Drawing.Point(107, 99)
    Me.Command35.Name = "Command35"
    Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command35.Size = New System.Drawing.Size(153, 73)
    Me.Command35.TabIndex = 42
    Me.Command35.Text = "Upload Values Budget"
    Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command35.UseVisualStyleBackColor = False
    '
    'Command37
    '
    Me.Command37.BackColor = System.Drawing.SystemColors.Control
    Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command37.Image = CType(resources.GetObject("Command37.Image"), System.Drawing.Image)
    Me.Command37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Command37.Location = New System.Drawing.Point(286, 99)
    Me.Command37.Name = "Command37"
    Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command37.Size = New System.Drawing.Size(153, 73)
    Me.Command37.TabIndex = 31
    Me.Command37.Text = "Analysis by Project"
    Me.Command37.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Command37.UseVisualStyleBackColor = False
    '
    'Command4
    '
    Me.Command4.BackColor = System.Drawing.SystemColors.Control
    Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
    Me.Command4.Location = New System.Drawing.Point(792, 472)
    Me.Command4.Name = "Command4"
    Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command4.Size = New System.Drawing.Size(132, 57)
    Me.Command4.TabIndex = 6
    Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.Command4.UseVisualStyleBackColor = False
    '
    'Label21
    '
    Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label21.ForeColor = System.Drawing.Color.White
    Me.Label21.Location = New System.Drawing.Point(-83, 0)
    Me.Label21.Name = "Label21"
    Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label21.Size = New System.Drawing.Size(1097, 28)
    Me.Label21.TabIndex = 8
    Me.Label21.Text = "Financial Reports And Profit and Losses"
    Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'ProgressBar1
    '
    Me.ProgressBar1.Location = New System.Drawing.Point(4, 520)
    Me.ProgressBar1.Maximum = 10000
    Me.ProgressBar1.Name = "ProgressBar1"
    Me.ProgressBar1.Size = New System.Drawing.Size(640, 9)
    Me.ProgressBar1.TabIndex = 7
    Me.ProgressBar1.Visible = False
    '
    'Button9
    '
    Me.Button9.BackColor = System.Drawing.SystemColors.Control
    Me.Button9.Cursor = System.Windows.Forms.Cursors.Default
    Me.Button9.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
    Me.Button9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Button9.Location = New System.Drawing.Point(654, 472)
    Me.Button9.Name = "Button9"
    Me.Button9.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Button9.Size = New System.Drawing.Size(132, 57)
    Me.Button9.TabIndex = 18
    Me.Button9.Text = "Stored Procedures"
    Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomRight
    Me.Button9.UseVisualStyleBackColor = False
    '
    'Avvia_Bilanci
    '
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(930, 535)
    Me.Controls.Add(Me.Button9)
    Me.Controls.Add(Me.SSTab1)
    Me.Controls.Add(Me.Command4)
    Me.Controls.Add(Me.ProgressBar1)
    Me.Controls.Add(Me.Label21)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(4, 23)
    Me.Name = "Avvia_Bilanci"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Trial Balances"
    Me.SSTab1.ResumeLayout(False)
    Me._SSTab1_TabPage0.ResumeLayout(False)
    Me._SSTab1_TabPage0.PerformLayout()
    Me.SSTab2.ResumeLayout(False)
    Me._SSTab2_TabPage0.ResumeLayout(False)
    Me._SSTab2_TabPage0.PerformLayout()
    Me._SSTab2_TabPage1.ResumeLayout(False)
    Me._SSTab2_TabPage2.ResumeLayout(False)
    Me._SSTab2_TabPage2.PerformLayout()
    Me._SSTab2_TabPage3.ResumeLayout(False)
    CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
    Me._SSTab1_TabPage1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
End Class
