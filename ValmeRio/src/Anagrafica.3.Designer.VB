Partial Class Anagrafica
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Anagrafica))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.C_telefono_ufficio = New System.Windows.Forms.TextBox()
        Me.C_numero_fax = New System.Windows.Forms.TextBox()
        Me.C_telefono_cellulare = New System.Windows.Forms.TextBox()
        Me.C_indirizzopostaelettronica = New System.Windows.Forms.TextBox()
        Me.C_note_contatto = New System.Windows.Forms.TextBox()
        Me.DataCombo5 = New System.Windows.Forms.ComboBox()
        Me.Cognome = New System.Windows.Forms.TextBox()
        Me.Nome = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataChiusura = New System.Windows.Forms.TextBox()
        Me.Badge = New System.Windows.Forms.TextBox()
        Me.Banca = New System.Windows.Forms.TextBox()
        Me.Intestatario = New System.Windows.Forms.TextBox()
        Me.C_Corrente = New System.Windows.Forms.TextBox()
        Me.Cin = New System.Windows.Forms.TextBox()
        Me.Cab = New System.Windows.Forms.TextBox()
        Me.Abi = New System.Windows.Forms.TextBox()
        Me.IBAN = New System.Windows.Forms.TextBox()
        Me.BIC = New System.Windows.Forms.TextBox()
        Me.IdContatto = New System.Windows.Forms.TextBox()
        Me.p_iva = New System.Windows.Forms.TextBox()
        Me.Codice_fiscale = New System.Windows.Forms.TextBox()
        Me.Note_contatto = New System.Windows.Forms.TextBox()
        Me.Indirizzopostaelettronica = New System.Windows.Forms.TextBox()
        Me.Numerofax = New System.Windows.Forms.TextBox()
        Me.telefonoufficio = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.statooprovincia = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Cap = New System.Windows.Forms.TextBox()
        Me.Indirizzo = New System.Windows.Forms.TextBox()
        Me.Nomesocietà = New System.Windows.Forms.TextBox()
        Me.DataSede = New System.Windows.Forms.ComboBox()
        Me.DataPagamto = New System.Windows.Forms.ComboBox()
        Me.DataConti = New System.Windows.Forms.ComboBox()
        Me.DataTipoAnagr = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Location = New System.Drawing.Point(819, 106)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(91, 52)
        Me.Command5.TabIndex = 74
        Me.Command5.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.Command5, "Elimina")
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(818, 310)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(91, 52)
        Me.Command2.TabIndex = 73
        Me.Command2.Text = "New contact"
        Me.ToolTip1.SetToolTip(Me.Command2, "Nuovo record")
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Location = New System.Drawing.Point(818, 38)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(91, 52)
        Me.Command8.TabIndex = 72
        Me.Command8.Text = "Birth"
        Me.ToolTip1.SetToolTip(Me.Command8, "Nuovo record")
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.Color.White
        Me.Command1.Location = New System.Drawing.Point(830, 67)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(73, 49)
        Me.Command1.TabIndex = 83
        Me.Command1.Text = "New Reference"
        Me.ToolTip1.SetToolTip(Me.Command1, "Nuovo record")
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.Color.White
        Me.Command3.Location = New System.Drawing.Point(830, 16)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(73, 49)
        Me.Command3.TabIndex = 82
        Me.Command3.Text = "Delete Reference"
        Me.ToolTip1.SetToolTip(Me.Command3, "Elimina")
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Location = New System.Drawing.Point(819, 174)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(91, 52)
        Me.Command9.TabIndex = 71
        Me.Command9.Text = "SAVE"
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Location = New System.Drawing.Point(819, 242)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(91, 52)
        Me.Command10.TabIndex = 70
        Me.Command10.Text = "DUPLICATE"
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Frame2.Controls.Add(Me.Button1)
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Command3)
        Me.Frame2.Controls.Add(Me.Command4)
        Me.Frame2.Controls.Add(Me.DataGrid1)
        Me.Frame2.Controls.Add(Me.C_telefono_ufficio)
        Me.Frame2.Controls.Add(Me.C_numero_fax)
        Me.Frame2.Controls.Add(Me.C_telefono_cellulare)
        Me.Frame2.Controls.Add(Me.C_indirizzopostaelettronica)
        Me.Frame2.Controls.Add(Me.C_note_contatto)
        Me.Frame2.Controls.Add(Me.DataCombo5)
        Me.Frame2.Controls.Add(Me.Cognome)
        Me.Frame2.Controls.Add(Me.Nome)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label19)
        Me.Frame2.Controls.Add(Me.Label20)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label17)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.ForeColor = System.Drawing.Color.White
        Me.Frame2.Location = New System.Drawing.Point(0, 367)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(914, 270)
        Me.Frame2.TabIndex = 34
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Direct Contact"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(830, 118)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(73, 49)
        Me.Button1.TabIndex = 84
        Me.Button1.Text = "SAVE"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(830, 223)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(73, 41)
        Me.Command4.TabIndex = 81
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid1.ColumnHeadersHeight = 29
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(11, 146)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid1.RowHeadersWidth = 51
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(814, 118)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 60
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'C_telefono_ufficio
        '
        Me.C_telefono_ufficio.AcceptsReturn = True
        Me.C_telefono_ufficio.BackColor = System.Drawing.SystemColors.Window
        Me.C_telefono_ufficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_telefono_ufficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_telefono_ufficio.Location = New System.Drawing.Point(96, 33)
        Me.C_telefono_ufficio.MaxLength = 30
        Me.C_telefono_ufficio.Name = "C_telefono_ufficio"
        Me.C_telefono_ufficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_telefono_ufficio.Size = New System.Drawing.Size(153, 20)
        Me.C_telefono_ufficio.TabIndex = 28
        '
        'C_numero_fax
        '
        Me.C_numero_fax.AcceptsReturn = True
        Me.C_numero_fax.BackColor = System.Drawing.SystemColors.Window
        Me.C_numero_fax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_numero_fax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_numero_fax.Location = New System.Drawing.Point(328, 33)
        Me.C_numero_fax.MaxLength = 30
        Me.C_numero_fax.Name = "C_numero_fax"
        Me.C_numero_fax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_numero_fax.Size = New System.Drawing.Size(145, 20)
        Me.C_numero_fax.TabIndex = 29
        '
        'C_telefono_cellulare
        '
        Me.C_telefono_cellulare.AcceptsReturn = True
        Me.C_telefono_cellulare.BackColor = System.Drawing.SystemColors.Window
        Me.C_telefono_cellulare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_telefono_cellulare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_telefono_cellulare.Location = New System.Drawing.Point(552, 33)
        Me.C_telefono_cellulare.MaxLength = 30
        Me.C_telefono_cellulare.Name = "C_telefono_cellulare"
        Me.C_telefono_cellulare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_telefono_cellulare.Size = New System.Drawing.Size(145, 20)
        Me.C_telefono_cellulare.TabIndex = 30
        '
        'C_indirizzopostaelettronica
        '
        Me.C_indirizzopostaelettronica.AcceptsReturn = True
        Me.C_indirizzopostaelettronica.BackColor = System.Drawing.SystemColors.Window
        Me.C_indirizzopostaelettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_indirizzopostaelettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_indirizzopostaelettronica.Location = New System.Drawing.Point(96, 55)
        Me.C_indirizzopostaelettronica.MaxLength = 50
        Me.C_indirizzopostaelettronica.Name = "C_indirizzopostaelettronica"
        Me.C_indirizzopostaelettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_indirizzopostaelettronica.Size = New System.Drawing.Size(377, 20)
        Me.C_indirizzopostaelettronica.TabIndex = 31
        '
        'C_note_contatto
        '
        Me.C_note_contatto.AcceptsReturn = True
        Me.C_note_contatto.BackColor = System.Drawing.SystemColors.Window
        Me.C_note_contatto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_note_contatto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_note_contatto.Location = New System.Drawing.Point(96, 77)
        Me.C_note_contatto.MaxLength = 4000
        Me.C_note_contatto.Multiline = True
        Me.C_note_contatto.Name = "C_note_contatto"
        Me.C_note_contatto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_note_contatto.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.C_note_contatto.Size = New System.Drawing.Size(728, 63)
        Me.C_note_contatto.TabIndex = 32
        '
        'DataCombo5
        '
        Me.DataCombo5.FormattingEnabled = True
        Me.DataCombo5.Location = New System.Drawing.Point(552, 10)
        Me.DataCombo5.Name = "DataCombo5"
        Me.DataCombo5.Size = New System.Drawing.Size(272, 21)
        Me.DataCombo5.TabIndex = 27
        '
        'Cognome
        '
        Me.Cognome.AcceptsReturn = True
        Me.Cognome.BackColor = System.Drawing.SystemColors.Window
        Me.Cognome.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cognome.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cognome.Location = New System.Drawing.Point(328, 10)
        Me.Cognome.MaxLength = 50
        Me.Cognome.Name = "Cognome"
        Me.Cognome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cognome.Size = New System.Drawing.Size(145, 20)
        Me.Cognome.TabIndex = 26
        '
        'Nome
        '
        Me.Nome.AcceptsReturn = True
        Me.Nome.BackColor = System.Drawing.SystemColors.Window
        Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nome.Location = New System.Drawing.Point(96, 10)
        Me.Nome.MaxLength = 50
        Me.Nome.Name = "Nome"
        Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nome.Size = New System.Drawing.Size(153, 20)
        Me.Nome.TabIndex = 25
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(8, 36)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(81, 15)
        Me.Label14.TabIndex = 59
        Me.Label14.Text = "Phone"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(8, 58)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(81, 15)
        Me.Label15.TabIndex = 58
        Me.Label15.Text = "E-mail"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(253, 36)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(81, 15)
        Me.Label19.TabIndex = 57
        Me.Label19.Text = "Fax"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(472, 36)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(81, 15)
        Me.Label20.TabIndex = 56
        Me.Label20.Text = "Mobile Phone"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(472, 13)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(81, 15)
        Me.Label18.TabIndex = 48
        Me.Label18.Text = "Function"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(253, 13)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(81, 15)
        Me.Label17.TabIndex = 47
        Me.Label17.Text = "Last name"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(8, 77)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(81, 15)
        Me.Label16.TabIndex = 46
        Me.Label16.Text = "Notes"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(8, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(81, 15)
        Me.Label13.TabIndex = 45
        Me.Label13.Text = "Name"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataChiusura)
        Me.Frame1.Controls.Add(Me.Badge)
        Me.Frame1.Controls.Add(Me.Banca)
        Me.Frame1.Controls.Add(Me.Intestatario)
        Me.Frame1.Controls.Add(Me.C_Corrente)
        Me.Frame1.Controls.Add(Me.Cin)
        Me.Frame1.Controls.Add(Me.Cab)
        Me.Frame1.Controls.Add(Me.Abi)
        Me.Frame1.Controls.Add(Me.IBAN)
        Me.Frame1.Controls.Add(Me.BIC)
        Me.Frame1.Controls.Add(Me.IdContatto)
        Me.Frame1.Controls.Add(Me.p_iva)
        Me.Frame1.Controls.Add(Me.Codice_fiscale)
        Me.Frame1.Controls.Add(Me.Note_contatto)
        Me.Frame1.Controls.Add(Me.Indirizzopostaelettronica)
        Me.Frame1.Controls.Add(Me.Numerofax)
        Me.Frame1.Controls.Add(Me.telefonoufficio)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.statooprovincia)
        Me.Frame1.Controls.Add(Me.DataCombo1)
        Me.Frame1.Controls.Add(Me.Cap)
        Me.Frame1.Controls.Add(Me.Indirizzo)
        Me.Frame1.Controls.Add(Me.Nomesocietà)
        Me.Frame1.Controls.Add(Me.DataSede)
        Me.Frame1.Controls.Add(Me.DataPagamto)
        Me.Frame1.Controls.Add(Me.DataConti)
        Me.Frame1.Controls.Add(Me.DataTipoAnagr)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.Label34)
        Me.Frame1.Controls.Add(Me.Label33)
        Me.Frame1.Controls.Add(Me.Label32)
        Me.Frame1.Controls.Add(Me.Label31)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label28)
        Me.Frame1.Controls.Add(Me.Label27)
        Me.Frame1.Controls.Add(Me.Label26)
        Me.Frame1.Controls.Add(Me.Label25)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(4, 32)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(808, 330)
        Me.Frame1.TabIndex = 33
        Me.Frame1.TabStop = False
        '
        'DataChiusura
        '
        Me.DataChiusura.AcceptsReturn = True
        Me.DataChiusura.BackColor = System.Drawing.SystemColors.Window
        Me.DataChiusura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataChiusura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataChiusura.Location = New System.Drawing.Point(714, 126)
        Me.DataChiusura.MaxLength = 0
        Me.DataChiusura.Name = "DataChiusura"
        Me.DataChiusura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataChiusura.Size = New System.Drawing.Size(79, 20)
        Me.DataChiusura.TabIndex = 82
        '
        'Badge
        '
        Me.Badge.AcceptsReturn = True
        Me.Badge.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Badge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Badge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Badge.Location = New System.Drawing.Point(448, 126)
        Me.Badge.MaxLength = 20
        Me.Badge.Name = "Badge"
        Me.Badge.ReadOnly = True
        Me.Badge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Badge.Size = New System.Drawing.Size(160, 20)
        Me.Badge.TabIndex = 12
        Me.Badge.TabStop = False
        '
        'Banca
        '
        Me.Banca.AcceptsReturn = True
        Me.Banca.BackColor = System.Drawing.SystemColors.Window
        Me.Banca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Banca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Banca.Location = New System.Drawing.Point(52, 244)
        Me.Banca.MaxLength = 100
        Me.Banca.Name = "Banca"
        Me.Banca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Banca.Size = New System.Drawing.Size(541, 20)
        Me.Banca.TabIndex = 20
        '
        'Intestatario
        '
        Me.Intestatario.AcceptsReturn = True
        Me.Intestatario.BackColor = System.Drawing.SystemColors.Window
        Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Intestatario.Location = New System.Drawing.Point(594, 196)
        Me.Intestatario.MaxLength = 50
        Me.Intestatario.Name = "Intestatario"
        Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Intestatario.Size = New System.Drawing.Size(209, 20)
        Me.Intestatario.TabIndex = 23
        '
        'C_Corrente
        '
        Me.C_Corrente.AcceptsReturn = True
        Me.C_Corrente.BackColor = System.Drawing.SystemColors.Window
        Me.C_Corrente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_Corrente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_Corrente.Location = New System.Drawing.Point(372, 220)
        Me.C_Corrente.MaxLength = 20
        Me.C_Corrente.Name = "C_Corrente"
        Me.C_Corrente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_Corrente.Size = New System.Drawing.Size(221, 20)
        Me.C_Corrente.TabIndex = 19
        '
        'Cin
        '
        Me.Cin.AcceptsReturn = True
        Me.Cin.BackColor = System.Drawing.SystemColors.Window
        Me.Cin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cin.Location = New System.Drawing.Point(268, 220)
        Me.Cin.MaxLength = 3
        Me.Cin.Name = "Cin"
        Me.Cin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cin.Size = New System.Drawing.Size(25, 20)
        Me.Cin.TabIndex = 18
        '
        'Cab
        '
        Me.Cab.AcceptsReturn = True
        Me.Cab.BackColor = System.Drawing.SystemColors.Window
        Me.Cab.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cab.Location = New System.Drawing.Point(164, 220)
        Me.Cab.MaxLength = 6
        Me.Cab.Name = "Cab"
        Me.Cab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cab.Size = New System.Drawing.Size(65, 20)
        Me.Cab.TabIndex = 17
        '
        'Abi
        '
        Me.Abi.AcceptsReturn = True
        Me.Abi.BackColor = System.Drawing.SystemColors.Window
        Me.Abi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Abi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Abi.Location = New System.Drawing.Point(52, 220)
        Me.Abi.MaxLength = 8
        Me.Abi.Name = "Abi"
        Me.Abi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Abi.Size = New System.Drawing.Size(65, 20)
        Me.Abi.TabIndex = 16
        '
        'IBAN
        '
        Me.IBAN.AcceptsReturn = True
        Me.IBAN.BackColor = System.Drawing.SystemColors.Window
        Me.IBAN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IBAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IBAN.Location = New System.Drawing.Point(52, 196)
        Me.IBAN.MaxLength = 34
        Me.IBAN.Name = "IBAN"
        Me.IBAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IBAN.Size = New System.Drawing.Size(204, 20)
        Me.IBAN.TabIndex = 21
        '
        'BIC
        '
        Me.BIC.AcceptsReturn = True
        Me.BIC.BackColor = System.Drawing.SystemColors.Window
        Me.BIC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BIC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BIC.Location = New System.Drawing.Point(305, 196)
        Me.BIC.MaxLength = 12
        Me.BIC.Name = "BIC"
        Me.BIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BIC.Size = New System.Drawing.Size(183, 20)
        Me.BIC.TabIndex = 22
        '
        'IdContatto
        '
        Me.IdContatto.AcceptsReturn = True
        Me.IdContatto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.IdContatto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdContatto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdContatto.Location = New System.Drawing.Point(96, 16)
        Me.IdContatto.MaxLength = 0
        Me.IdContatto.Name = "IdContatto"
        Me.IdContatto.ReadOnly = True
        Me.IdContatto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdContatto.Size = New System.Drawing.Size(73, 20)
        Me.IdContatto.TabIndex = 54
        Me.IdContatto.TabStop = False
        '
        'p_iva
        '
        Me.p_iva.AcceptsReturn = True
        Me.p_iva.BackColor = System.Drawing.SystemColors.Window
        Me.p_iva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.p_iva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.p_iva.Location = New System.Drawing.Point(448, 150)
        Me.p_iva.MaxLength = 13
        Me.p_iva.Name = "p_iva"
        Me.p_iva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.p_iva.Size = New System.Drawing.Size(233, 20)
        Me.p_iva.TabIndex = 14
        '
        'Codice_fiscale
        '
        Me.Codice_fiscale.AcceptsReturn = True
        Me.Codice_fiscale.BackColor = System.Drawing.SystemColors.Window
        Me.Codice_fiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Codice_fiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Codice_fiscale.Location = New System.Drawing.Point(96, 150)
        Me.Codice_fiscale.MaxLength = 16
        Me.Codice_fiscale.Name = "Codice_fiscale"
        Me.Codice_fiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Codice_fiscale.Size = New System.Drawing.Size(225, 20)
        Me.Codice_fiscale.TabIndex = 13
        '
        'Note_contatto
        '
        Me.Note_contatto.AcceptsReturn = True
        Me.Note_contatto.BackColor = System.Drawing.SystemColors.Window
        Me.Note_contatto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Note_contatto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Note_contatto.Location = New System.Drawing.Point(52, 272)
        Me.Note_contatto.MaxLength = 4000
        Me.Note_contatto.Multiline = True
        Me.Note_contatto.Name = "Note_contatto"
        Me.Note_contatto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Note_contatto.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Note_contatto.Size = New System.Drawing.Size(741, 55)
        Me.Note_contatto.TabIndex = 24
        '
        'Indirizzopostaelettronica
        '
        Me.Indirizzopostaelettronica.AcceptsReturn = True
        Me.Indirizzopostaelettronica.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzopostaelettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzopostaelettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzopostaelettronica.Location = New System.Drawing.Point(96, 104)
        Me.Indirizzopostaelettronica.MaxLength = 0
        Me.Indirizzopostaelettronica.Name = "Indirizzopostaelettronica"
        Me.Indirizzopostaelettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzopostaelettronica.Size = New System.Drawing.Size(225, 20)
        Me.Indirizzopostaelettronica.TabIndex = 9
        '
        'Numerofax
        '
        Me.Numerofax.AcceptsReturn = True
        Me.Numerofax.BackColor = System.Drawing.SystemColors.Window
        Me.Numerofax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerofax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerofax.Location = New System.Drawing.Point(480, 82)
        Me.Numerofax.MaxLength = 0
        Me.Numerofax.Name = "Numerofax"
        Me.Numerofax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerofax.Size = New System.Drawing.Size(313, 20)
        Me.Numerofax.TabIndex = 8
        '
        'telefonoufficio
        '
        Me.telefonoufficio.AcceptsReturn = True
        Me.telefonoufficio.BackColor = System.Drawing.SystemColors.Window
        Me.telefonoufficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.telefonoufficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.telefonoufficio.Location = New System.Drawing.Point(96, 82)
        Me.telefonoufficio.MaxLength = 0
        Me.telefonoufficio.Name = "telefonoufficio"
        Me.telefonoufficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.telefonoufficio.Size = New System.Drawing.Size(225, 20)
        Me.telefonoufficio.TabIndex = 7
        '
        'DataCombo2
        '
        Me.DataCombo2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(638, 60)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(155, 21)
        Me.DataCombo2.TabIndex = 6
        '
        'statooprovincia
        '
        Me.statooprovincia.AcceptsReturn = True
        Me.statooprovincia.BackColor = System.Drawing.Color.White
        Me.statooprovincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.statooprovincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.statooprovincia.Location = New System.Drawing.Point(547, 60)
        Me.statooprovincia.MaxLength = 0
        Me.statooprovincia.Name = "statooprovincia"
        Me.statooprovincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statooprovincia.Size = New System.Drawing.Size(33, 20)
        Me.statooprovincia.TabIndex = 5
        '
        'DataCombo1
        '
        Me.DataCombo1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(228, 60)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(273, 21)
        Me.DataCombo1.TabIndex = 3
        '
        'Cap
        '
        Me.Cap.AcceptsReturn = True
        Me.Cap.BackColor = System.Drawing.SystemColors.Window
        Me.Cap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cap.Location = New System.Drawing.Point(96, 60)
        Me.Cap.MaxLength = 5
        Me.Cap.Name = "Cap"
        Me.Cap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cap.Size = New System.Drawing.Size(87, 20)
        Me.Cap.TabIndex = 4
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(96, 38)
        Me.Indirizzo.MaxLength = 0
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(385, 20)
        Me.Indirizzo.TabIndex = 2
        '
        'Nomesocietà
        '
        Me.Nomesocietà.AcceptsReturn = True
        Me.Nomesocietà.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Nomesocietà.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nomesocietà.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nomesocietà.Location = New System.Drawing.Point(169, 16)
        Me.Nomesocietà.MaxLength = 60
        Me.Nomesocietà.Name = "Nomesocietà"
        Me.Nomesocietà.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nomesocietà.Size = New System.Drawing.Size(312, 20)
        Me.Nomesocietà.TabIndex = 0
        '
        'DataSede
        '
        Me.DataSede.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataSede.FormattingEnabled = True
        Me.DataSede.Location = New System.Drawing.Point(560, 16)
        Me.DataSede.Name = "DataSede"
        Me.DataSede.Size = New System.Drawing.Size(233, 21)
        Me.DataSede.TabIndex = 1
        '
        'DataPagamto
        '
        Me.DataPagamto.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataPagamto.FormattingEnabled = True
        Me.DataPagamto.Location = New System.Drawing.Point(480, 104)
        Me.DataPagamto.Name = "DataPagamto"
        Me.DataPagamto.Size = New System.Drawing.Size(313, 21)
        Me.DataPagamto.TabIndex = 10
        '
        'DataConti
        '
        Me.DataConti.FormattingEnabled = True
        Me.DataConti.Location = New System.Drawing.Point(183, 171)
        Me.DataConti.Name = "DataConti"
        Me.DataConti.Size = New System.Drawing.Size(425, 21)
        Me.DataConti.TabIndex = 15
        '
        'DataTipoAnagr
        '
        Me.DataTipoAnagr.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataTipoAnagr.FormattingEnabled = True
        Me.DataTipoAnagr.Location = New System.Drawing.Point(96, 126)
        Me.DataTipoAnagr.Name = "DataTipoAnagr"
        Me.DataTipoAnagr.Size = New System.Drawing.Size(225, 21)
        Me.DataTipoAnagr.TabIndex = 11
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(3, 129)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(89, 15)
        Me.Label35.TabIndex = 78
        Me.Label35.Text = "Kind"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(328, 129)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(89, 15)
        Me.Label34.TabIndex = 69
        Me.Label34.Text = "BADGE"
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(1, 247)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(58, 15)
        Me.Label33.TabIndex = 68
        Me.Label33.Text = "Bank"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(488, 199)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(105, 15)
        Me.Label32.TabIndex = 67
        Me.Label32.Text = "Nominee C/C"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(256, 199)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(49, 15)
        Me.Label31.TabIndex = 66
        Me.Label31.Text = "SWIFT"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(299, 223)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(81, 15)
        Me.Label30.TabIndex = 65
        Me.Label30.Text = "Account Nr."
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(235, 223)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(33, 15)
        Me.Label29.TabIndex = 64
        Me.Label29.Text = "CIN"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(123, 223)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(49, 15)
        Me.Label28.TabIndex = 63
        Me.Label28.Text = "Cab"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(3, 223)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(33, 15)
        Me.Label27.TabIndex = 62
        Me.Label27.Text = "Bank Code"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(3, 199)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(53, 15)
        Me.Label26.TabIndex = 61
        Me.Label26.Text = "IBAN"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(3, 174)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(248, 15)
        Me.Label25.TabIndex = 60
        Me.Label25.Text = "Ledger Account Sub Account"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(328, 107)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(145, 15)
        Me.Label10.TabIndex = 55
        Me.Label10.Text = "Terms of Payment"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(328, 153)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(114, 15)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "VAT Number"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(3, 153)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(89, 15)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "TIN Number"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(507, 19)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(52, 15)
        Me.Label22.TabIndex = 51
        Me.Label22.Text = "Branch"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(3, 268)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(53, 15)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "Notes"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(3, 107)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(89, 15)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "E-Mail"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(328, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(89, 15)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "Fax number"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(3, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(89, 15)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Phone"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(586, 63)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(46, 15)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Country"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(507, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(46, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Distr"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(189, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Town"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(3, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 15)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Zip Code"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(3, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 15)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Address"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(3, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 15)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Company Name"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(609, 129)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 15)
        Me.Label11.TabIndex = 83
        Me.Label11.Text = "Closure Date"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-66, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1047, 29)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Personal information management"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Anagrafica
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(915, 639)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Anagrafica"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
