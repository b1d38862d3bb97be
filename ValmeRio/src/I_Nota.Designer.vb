<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_Nota
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents TraIva1 As System.Windows.Forms.TextBox
    Public WithEvents Detrazione1 As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents PrezzoUnitario As System.Windows.Forms.TextBox
    Public WithEvents Articolo As System.Windows.Forms.TextBox
    Public WithEvents Indirizzo As System.Windows.Forms.TextBox
    Public WithEvents Cap As System.Windows.Forms.TextBox
    Public WithEvents statooprovincia As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_Nota))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrezzoUnitario = New System.Windows.Forms.TextBox
        Me.Command3 = New System.Windows.Forms.Button
        Me.TraIva1 = New System.Windows.Forms.TextBox
        Me.Detrazione1 = New System.Windows.Forms.TextBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Articolo = New System.Windows.Forms.TextBox
        Me.Indirizzo = New System.Windows.Forms.TextBox
        Me.Cap = New System.Windows.Forms.TextBox
        Me.statooprovincia = New System.Windows.Forms.TextBox
        Me.DataCombo3 = New System.Windows.Forms.ComboBox
        Me.DataCombo2 = New System.Windows.Forms.ComboBox
        Me.DataCombo1 = New System.Windows.Forms.ComboBox
        Me.DataCombo5 = New System.Windows.Forms.ComboBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.NumeroNota = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.NumeroPrimaNota = New System.Windows.Forms.TextBox
        Me.TraIva = New System.Windows.Forms.TextBox
        Me.Detrazione = New System.Windows.Forms.TextBox
        Me.Combo4 = New System.Windows.Forms.ComboBox
        Me.Data = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Command1 = New System.Windows.Forms.Button
        Me.IdSpeseSpedizione = New System.Windows.Forms.TextBox
        Me.IdSpeseIncasso = New System.Windows.Forms.TextBox
        Me.Command4 = New System.Windows.Forms.Button
        Me.DcProgetto = New System.Windows.Forms.ComboBox
        Me.ComboSede = New System.Windows.Forms.ComboBox
        Me.DCBItem = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CommonDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrezzoUnitario
        '
        Me.PrezzoUnitario.AcceptsReturn = True
        Me.PrezzoUnitario.BackColor = System.Drawing.SystemColors.Window
        Me.PrezzoUnitario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrezzoUnitario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrezzoUnitario.Location = New System.Drawing.Point(543, 563)
        Me.PrezzoUnitario.Margin = New System.Windows.Forms.Padding(4)
        Me.PrezzoUnitario.MaxLength = 0
        Me.PrezzoUnitario.Name = "PrezzoUnitario"
        Me.PrezzoUnitario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrezzoUnitario.Size = New System.Drawing.Size(117, 20)
        Me.PrezzoUnitario.TabIndex = 8
        Me.PrezzoUnitario.Text = "0,00"
        Me.PrezzoUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.PrezzoUnitario, "0,00")
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.Enabled = False
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(378, 590)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(172, 60)
        Me.Command3.TabIndex = 36
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'TraIva1
        '
        Me.TraIva1.AcceptsReturn = True
        Me.TraIva1.BackColor = System.Drawing.Color.Red
        Me.TraIva1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TraIva1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TraIva1.Location = New System.Drawing.Point(752, 560)
        Me.TraIva1.Margin = New System.Windows.Forms.Padding(4)
        Me.TraIva1.MaxLength = 0
        Me.TraIva1.Name = "TraIva1"
        Me.TraIva1.ReadOnly = True
        Me.TraIva1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TraIva1.Size = New System.Drawing.Size(95, 20)
        Me.TraIva1.TabIndex = 34
        Me.TraIva1.TabStop = False
        Me.TraIva1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TraIva1.Visible = False
        '
        'Detrazione1
        '
        Me.Detrazione1.AcceptsReturn = True
        Me.Detrazione1.BackColor = System.Drawing.Color.Red
        Me.Detrazione1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Detrazione1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Detrazione1.Location = New System.Drawing.Point(769, 560)
        Me.Detrazione1.Margin = New System.Windows.Forms.Padding(4)
        Me.Detrazione1.MaxLength = 0
        Me.Detrazione1.Name = "Detrazione1"
        Me.Detrazione1.ReadOnly = True
        Me.Detrazione1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Detrazione1.Size = New System.Drawing.Size(91, 20)
        Me.Detrazione1.TabIndex = 32
        Me.Detrazione1.TabStop = False
        Me.Detrazione1.Text = "100,00"
        Me.Detrazione1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Detrazione1.Visible = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Articolo)
        Me.Frame2.Controls.Add(Me.Indirizzo)
        Me.Frame2.Controls.Add(Me.Cap)
        Me.Frame2.Controls.Add(Me.statooprovincia)
        Me.Frame2.Controls.Add(Me.DataCombo3)
        Me.Frame2.Controls.Add(Me.DataCombo2)
        Me.Frame2.Controls.Add(Me.DataCombo1)
        Me.Frame2.Controls.Add(Me.DataCombo5)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.Label27)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(1, 80)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(892, 449)
        Me.Frame2.TabIndex = 18
        Me.Frame2.TabStop = False
        '
        'Articolo
        '
        Me.Articolo.AcceptsReturn = True
        Me.Articolo.BackColor = System.Drawing.SystemColors.Window
        Me.Articolo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Articolo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Articolo.Location = New System.Drawing.Point(135, 128)
        Me.Articolo.Margin = New System.Windows.Forms.Padding(4)
        Me.Articolo.MaxLength = 3000
        Me.Articolo.Multiline = True
        Me.Articolo.Name = "Articolo"
        Me.Articolo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Articolo.Size = New System.Drawing.Size(747, 317)
        Me.Articolo.TabIndex = 4
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(135, 46)
        Me.Indirizzo.Margin = New System.Windows.Forms.Padding(4)
        Me.Indirizzo.MaxLength = 0
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.ReadOnly = True
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(512, 20)
        Me.Indirizzo.TabIndex = 21
        Me.Indirizzo.TabStop = False
        '
        'Cap
        '
        Me.Cap.AcceptsReturn = True
        Me.Cap.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cap.Location = New System.Drawing.Point(135, 70)
        Me.Cap.Margin = New System.Windows.Forms.Padding(4)
        Me.Cap.MaxLength = 5
        Me.Cap.Name = "Cap"
        Me.Cap.ReadOnly = True
        Me.Cap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cap.Size = New System.Drawing.Size(75, 20)
        Me.Cap.TabIndex = 20
        Me.Cap.TabStop = False
        '
        'statooprovincia
        '
        Me.statooprovincia.AcceptsReturn = True
        Me.statooprovincia.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.statooprovincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.statooprovincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.statooprovincia.Location = New System.Drawing.Point(594, 70)
        Me.statooprovincia.Margin = New System.Windows.Forms.Padding(4)
        Me.statooprovincia.MaxLength = 0
        Me.statooprovincia.Name = "statooprovincia"
        Me.statooprovincia.ReadOnly = True
        Me.statooprovincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statooprovincia.Size = New System.Drawing.Size(43, 20)
        Me.statooprovincia.TabIndex = 19
        Me.statooprovincia.TabStop = False
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(135, 96)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(537, 21)
        Me.DataCombo3.TabIndex = 3
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(135, 20)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(385, 21)
        Me.DataCombo2.TabIndex = 2
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(721, 70)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(161, 21)
        Me.DataCombo1.TabIndex = 22
        '
        'DataCombo5
        '
        Me.DataCombo5.FormattingEnabled = True
        Me.DataCombo5.Location = New System.Drawing.Point(264, 70)
        Me.DataCombo5.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo5.Name = "DataCombo5"
        Me.DataCombo5.Size = New System.Drawing.Size(281, 21)
        Me.DataCombo5.TabIndex = 23
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(11, 128)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(140, 15)
        Me.Label25.TabIndex = 40
        Me.Label25.Text = "Description"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(553, 73)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(44, 15)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Distr"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(658, 73)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(55, 15)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Country"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(11, 49)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(97, 15)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Address"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(11, 73)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(76, 15)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Modify Positions"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(221, 73)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(45, 15)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Town"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(11, 23)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(76, 15)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Debitor"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(11, 99)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(125, 15)
        Me.Label27.TabIndex = 24
        Me.Label27.Text = "Terms of Payment"
        '
        'NumeroNota
        '
        Me.NumeroNota.AcceptsReturn = True
        Me.NumeroNota.BackColor = System.Drawing.Color.Red
        Me.NumeroNota.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroNota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroNota.Location = New System.Drawing.Point(857, 49)
        Me.NumeroNota.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroNota.MaxLength = 5
        Me.NumeroNota.Name = "NumeroNota"
        Me.NumeroNota.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroNota.Size = New System.Drawing.Size(75, 20)
        Me.NumeroNota.TabIndex = 17
        Me.NumeroNota.TabStop = False
        Me.NumeroNota.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.NumeroPrimaNota)
        Me.Frame1.Controls.Add(Me.TraIva)
        Me.Frame1.Controls.Add(Me.Detrazione)
        Me.Frame1.Controls.Add(Me.Combo4)
        Me.Frame1.Controls.Add(Me.Data)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label18)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(1, 39)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(801, 41)
        Me.Frame1.TabIndex = 13
        Me.Frame1.TabStop = False
        '
        'NumeroPrimaNota
        '
        Me.NumeroPrimaNota.AcceptsReturn = True
        Me.NumeroPrimaNota.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroPrimaNota.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroPrimaNota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroPrimaNota.Location = New System.Drawing.Point(619, 11)
        Me.NumeroPrimaNota.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroPrimaNota.MaxLength = 0
        Me.NumeroPrimaNota.Name = "NumeroPrimaNota"
        Me.NumeroPrimaNota.ReadOnly = True
        Me.NumeroPrimaNota.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroPrimaNota.Size = New System.Drawing.Size(160, 20)
        Me.NumeroPrimaNota.TabIndex = 41
        Me.NumeroPrimaNota.TabStop = False
        '
        'TraIva
        '
        Me.TraIva.AcceptsReturn = True
        Me.TraIva.BackColor = System.Drawing.Color.Red
        Me.TraIva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TraIva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TraIva.Location = New System.Drawing.Point(800, 10)
        Me.TraIva.Margin = New System.Windows.Forms.Padding(4)
        Me.TraIva.MaxLength = 0
        Me.TraIva.Name = "TraIva"
        Me.TraIva.ReadOnly = True
        Me.TraIva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TraIva.Size = New System.Drawing.Size(19, 20)
        Me.TraIva.TabIndex = 35
        Me.TraIva.TabStop = False
        Me.TraIva.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TraIva.Visible = False
        '
        'Detrazione
        '
        Me.Detrazione.AcceptsReturn = True
        Me.Detrazione.BackColor = System.Drawing.Color.Red
        Me.Detrazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Detrazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Detrazione.Location = New System.Drawing.Point(725, 10)
        Me.Detrazione.Margin = New System.Windows.Forms.Padding(4)
        Me.Detrazione.MaxLength = 0
        Me.Detrazione.Name = "Detrazione"
        Me.Detrazione.ReadOnly = True
        Me.Detrazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Detrazione.Size = New System.Drawing.Size(19, 20)
        Me.Detrazione.TabIndex = 33
        Me.Detrazione.TabStop = False
        Me.Detrazione.Text = "100,00"
        Me.Detrazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Detrazione.Visible = False
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.SystemColors.Window
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(107, 10)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(224, 21)
        Me.Combo4.TabIndex = 0
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.SystemColors.Window
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(397, 11)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(85, 20)
        Me.Data.TabIndex = 1
        Me.Data.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(512, 12)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(161, 21)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Book Keeping"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(11, 12)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(97, 21)
        Me.Label18.TabIndex = 15
        Me.Label18.Text = "Kind of Note"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(353, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(44, 21)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Date"
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(550, 590)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(172, 60)
        Me.Command1.TabIndex = 9
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'IdSpeseSpedizione
        '
        Me.IdSpeseSpedizione.AcceptsReturn = True
        Me.IdSpeseSpedizione.BackColor = System.Drawing.Color.Red
        Me.IdSpeseSpedizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdSpeseSpedizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdSpeseSpedizione.Location = New System.Drawing.Point(107, 0)
        Me.IdSpeseSpedizione.Margin = New System.Windows.Forms.Padding(4)
        Me.IdSpeseSpedizione.MaxLength = 0
        Me.IdSpeseSpedizione.Name = "IdSpeseSpedizione"
        Me.IdSpeseSpedizione.ReadOnly = True
        Me.IdSpeseSpedizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdSpeseSpedizione.Size = New System.Drawing.Size(72, 20)
        Me.IdSpeseSpedizione.TabIndex = 12
        Me.IdSpeseSpedizione.TabStop = False
        Me.IdSpeseSpedizione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IdSpeseSpedizione.Visible = False
        '
        'IdSpeseIncasso
        '
        Me.IdSpeseIncasso.AcceptsReturn = True
        Me.IdSpeseIncasso.BackColor = System.Drawing.Color.Red
        Me.IdSpeseIncasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdSpeseIncasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdSpeseIncasso.Location = New System.Drawing.Point(107, 0)
        Me.IdSpeseIncasso.Margin = New System.Windows.Forms.Padding(4)
        Me.IdSpeseIncasso.MaxLength = 0
        Me.IdSpeseIncasso.Name = "IdSpeseIncasso"
        Me.IdSpeseIncasso.ReadOnly = True
        Me.IdSpeseIncasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdSpeseIncasso.Size = New System.Drawing.Size(72, 20)
        Me.IdSpeseIncasso.TabIndex = 11
        Me.IdSpeseIncasso.TabStop = False
        Me.IdSpeseIncasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IdSpeseIncasso.Visible = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(722, 590)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(172, 60)
        Me.Command4.TabIndex = 10
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(79, 537)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(361, 21)
        Me.DcProgetto.TabIndex = 5
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(543, 537)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(161, 21)
        Me.ComboSede.TabIndex = 6
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(79, 563)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(361, 21)
        Me.DCBItem.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(6, 540)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(65, 15)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Project"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(6, 566)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(76, 15)
        Me.Label21.TabIndex = 38
        Me.Label21.Text = "Account"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(448, 540)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(87, 15)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Branch"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(448, 566)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(97, 15)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Amount"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(-319, 0)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(1537, 28)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Print Debit Note"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'I_Nota
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(898, 657)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.TraIva1)
        Me.Controls.Add(Me.Detrazione1)
        Me.Controls.Add(Me.PrezzoUnitario)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.NumeroNota)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.IdSpeseSpedizione)
        Me.Controls.Add(Me.IdSpeseIncasso)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label8)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(21, 40)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "I_Nota"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Debit Note"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents NumeroNota As System.Windows.Forms.TextBox
    Public WithEvents NumeroPrimaNota As System.Windows.Forms.TextBox
    Public WithEvents TraIva As System.Windows.Forms.TextBox
    Public WithEvents Detrazione As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents IdSpeseSpedizione As System.Windows.Forms.TextBox
    Public WithEvents IdSpeseIncasso As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents CommonDialog1 As System.Windows.Forms.SaveFileDialog
End Class
