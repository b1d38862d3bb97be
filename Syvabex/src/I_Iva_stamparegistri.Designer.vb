Partial Friend Class I_Iva_stamparegistri

	'The controls that the form's code declares, laid out: the register and section, the period
	'to print with the final-print box, the journal period, the sections with their last final
	'prints, the progress bar and the exit.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Combo4 = New System.Windows.Forms.ComboBox()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.DCSezionale = New System.Windows.Forms.ComboBox()
		Me.CheckIntra = New System.Windows.Forms.CheckBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Mese = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Anno = New System.Windows.Forms.TextBox()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Mese1 = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Anno1 = New System.Windows.Forms.TextBox()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Frame1.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(12, 8)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(400, 20)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Stampa sezionali Iva"
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'Frame1
		'
		Me.Frame1.Location = New System.Drawing.Point(12, 32)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(360, 110)
		Me.Frame1.TabIndex = 1
		'
		'Label18
		'
		Me.Label18.Location = New System.Drawing.Point(10, 20)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(110, 18)
		Me.Label18.TabIndex = 2
		Me.Label18.Text = "Tipo Registro"
		Me.Frame1.Controls.Add(Me.Label18)
		'
		'Combo4
		'
		Me.Combo4.Location = New System.Drawing.Point(130, 18)
		Me.Combo4.Name = "Combo4"
		Me.Combo4.Size = New System.Drawing.Size(75, 21)
		Me.Combo4.TabIndex = 3
		Me.Combo4.FormattingEnabled = True
		Me.ToolTip1.SetToolTip(Me.Combo4, "A - Acquisti; C - Corrispettivi; V - Vendite")
		Me.Frame1.Controls.Add(Me.Combo4)
		'
		'Label19
		'
		Me.Label19.Location = New System.Drawing.Point(10, 50)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(110, 18)
		Me.Label19.TabIndex = 4
		Me.Label19.Text = "Sezionale Iva"
		Me.Frame1.Controls.Add(Me.Label19)
		'
		'DCSezionale
		'
		Me.DCSezionale.Location = New System.Drawing.Point(130, 48)
		Me.DCSezionale.Name = "DCSezionale"
		Me.DCSezionale.Size = New System.Drawing.Size(215, 21)
		Me.DCSezionale.TabIndex = 5
		Me.DCSezionale.FormattingEnabled = True
		Me.Frame1.Controls.Add(Me.DCSezionale)
		'
		'CheckIntra
		'
		Me.CheckIntra.Location = New System.Drawing.Point(130, 78)
		Me.CheckIntra.Name = "CheckIntra"
		Me.CheckIntra.Size = New System.Drawing.Size(20, 20)
		Me.CheckIntra.TabIndex = 6
		Me.Frame1.Controls.Add(Me.CheckIntra)
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(155, 80)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(190, 18)
		Me.Label4.TabIndex = 7
		Me.Label4.Text = "Registro IVA Intrastat"
		Me.Frame1.Controls.Add(Me.Label4)
		'
		'Frame5
		'
		Me.Frame5.Location = New System.Drawing.Point(384, 32)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Size = New System.Drawing.Size(360, 110)
		Me.Frame5.TabIndex = 8
		Me.Frame5.Text = "Periodo Stampa"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(10, 22)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(50, 18)
		Me.Label2.TabIndex = 9
		Me.Label2.Text = "Mese"
		Me.Frame5.Controls.Add(Me.Label2)
		'
		'Mese
		'
		Me.Mese.Location = New System.Drawing.Point(60, 20)
		Me.Mese.Name = "Mese"
		Me.Mese.Size = New System.Drawing.Size(40, 20)
		Me.Mese.TabIndex = 10
		Me.Frame5.Controls.Add(Me.Mese)
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(110, 22)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(40, 18)
		Me.Label3.TabIndex = 11
		Me.Label3.Text = "Anno"
		Me.Frame5.Controls.Add(Me.Label3)
		'
		'Anno
		'
		Me.Anno.Location = New System.Drawing.Point(150, 20)
		Me.Anno.Name = "Anno"
		Me.Anno.Size = New System.Drawing.Size(60, 20)
		Me.Anno.TabIndex = 12
		Me.Frame5.Controls.Add(Me.Anno)
		'
		'Check1
		'
		Me.Check1.Location = New System.Drawing.Point(220, 20)
		Me.Check1.Name = "Check1"
		Me.Check1.Size = New System.Drawing.Size(20, 20)
		Me.Check1.TabIndex = 13
		Me.Frame5.Controls.Add(Me.Check1)
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(242, 22)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(110, 18)
		Me.Label1.TabIndex = 14
		Me.Label1.Text = "Stampa Definitiva"
		Me.Frame5.Controls.Add(Me.Label1)
		'
		'Command6
		'
		Me.Command6.Location = New System.Drawing.Point(10, 50)
		Me.Command6.Name = "Command6"
		Me.Command6.Size = New System.Drawing.Size(165, 25)
		Me.Command6.TabIndex = 15
		Me.Command6.Text = "Stampa Registro Periodo"
		Me.Frame5.Controls.Add(Me.Command6)
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(185, 50)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(165, 25)
		Me.Command1.TabIndex = 16
		Me.Command1.Text = "Stampa Tutto il Registro"
		Me.Frame5.Controls.Add(Me.Command1)
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(10, 80)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(165, 25)
		Me.Command2.TabIndex = 17
		Me.Command2.Text = "Stampa Orizz."
		Me.Command2.Visible = False
		Me.Frame5.Controls.Add(Me.Command2)
		'
		'GroupBox1
		'
		Me.GroupBox1.Location = New System.Drawing.Point(12, 148)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(732, 80)
		Me.GroupBox1.TabIndex = 18
		Me.GroupBox1.Text = "Movimenti Contabili"
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(10, 22)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(50, 18)
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Mese"
		Me.GroupBox1.Controls.Add(Me.Label6)
		'
		'Mese1
		'
		Me.Mese1.Location = New System.Drawing.Point(60, 20)
		Me.Mese1.Name = "Mese1"
		Me.Mese1.Size = New System.Drawing.Size(40, 20)
		Me.Mese1.TabIndex = 20
		Me.GroupBox1.Controls.Add(Me.Mese1)
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(110, 22)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(40, 18)
		Me.Label5.TabIndex = 21
		Me.Label5.Text = "Anno"
		Me.GroupBox1.Controls.Add(Me.Label5)
		'
		'Anno1
		'
		Me.Anno1.Location = New System.Drawing.Point(150, 20)
		Me.Anno1.Name = "Anno1"
		Me.Anno1.Size = New System.Drawing.Size(60, 20)
		Me.Anno1.TabIndex = 22
		Me.GroupBox1.Controls.Add(Me.Anno1)
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(10, 48)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(170, 25)
		Me.Button1.TabIndex = 23
		Me.Button1.Text = "Stampa Giornale Periodo"
		Me.GroupBox1.Controls.Add(Me.Button1)
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(190, 48)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(200, 25)
		Me.Button2.TabIndex = 24
		Me.Button2.Text = "Stampa Riep. Giornale Periodo"
		Me.GroupBox1.Controls.Add(Me.Button2)
		'
		'Button3
		'
		Me.Button3.Location = New System.Drawing.Point(400, 48)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(170, 25)
		Me.Button3.TabIndex = 25
		Me.Button3.Text = "Stampa Giornale Periodo"
		Me.GroupBox1.Controls.Add(Me.Button3)
		'
		'DataGrid1
		'
		Me.DataGrid1.Location = New System.Drawing.Point(12, 236)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.Size = New System.Drawing.Size(732, 220)
		Me.DataGrid1.TabIndex = 26
		Me.DataGrid1.AllowUserToAddRows = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(12, 464)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(600, 20)
		Me.ProgressBar1.TabIndex = 27
		Me.ProgressBar1.Visible = False
		'
		'Command4
		'
		Me.Command4.Location = New System.Drawing.Point(644, 462)
		Me.Command4.Name = "Command4"
		Me.Command4.Size = New System.Drawing.Size(100, 25)
		Me.Command4.TabIndex = 28
		Me.Command4.Text = "Esci"
		'
		'I_Iva_stamparegistri
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(756, 496)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Frame5)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label21)
		Me.Name = "I_Iva_stamparegistri"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Stampa Registri Iva"
		Me.Frame1.ResumeLayout(False)
		Me.Frame5.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

End Class
