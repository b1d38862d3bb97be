Partial Friend Class I_IvaPreparaStampe

	'The controls that the form's code declares, laid out: the period (month or quarter, year), the
	'draft and final settlement prints, the monthly VAT balances and the exit.
	Private components As System.ComponentModel.IContainer

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Mese = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Anno = New System.Windows.Forms.TextBox()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Frame5.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame3.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(12, 8)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(460, 24)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Stampe Iva"
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
		'
		'Frame5
		'
		Me.Frame5.Location = New System.Drawing.Point(12, 40)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Size = New System.Drawing.Size(460, 56)
		Me.Frame5.TabIndex = 1
		Me.Frame5.Text = "Periodo Stampa"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(10, 24)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(50, 18)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Mese"
		Me.Frame5.Controls.Add(Me.Label2)
		'
		'Mese
		'
		Me.Mese.Location = New System.Drawing.Point(60, 22)
		Me.Mese.Name = "Mese"
		Me.Mese.Size = New System.Drawing.Size(50, 20)
		Me.Mese.TabIndex = 3
		Me.Frame5.Controls.Add(Me.Mese)
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(130, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(50, 18)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Anno"
		Me.Frame5.Controls.Add(Me.Label1)
		'
		'Anno
		'
		Me.Anno.Location = New System.Drawing.Point(180, 22)
		Me.Anno.Name = "Anno"
		Me.Anno.Size = New System.Drawing.Size(70, 20)
		Me.Anno.TabIndex = 5
		Me.Frame5.Controls.Add(Me.Anno)
		'
		'Frame2
		'
		Me.Frame2.Location = New System.Drawing.Point(12, 102)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(460, 90)
		Me.Frame2.TabIndex = 6
		Me.Frame2.Text = "Liquidazione Periodica Iva"
		'
		'Frame4
		'
		Me.Frame4.Location = New System.Drawing.Point(8, 18)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Size = New System.Drawing.Size(292, 64)
		Me.Frame4.TabIndex = 7
		Me.Frame4.Text = "Stampe non definitive"
		Me.Frame2.Controls.Add(Me.Frame4)
		'
		'Command6
		'
		Me.Command6.Location = New System.Drawing.Point(8, 20)
		Me.Command6.Name = "Command6"
		Me.Command6.Size = New System.Drawing.Size(136, 36)
		Me.Command6.TabIndex = 8
		Me.Command6.Text = "Liquidazione periodica in €"
		Me.Frame4.Controls.Add(Me.Command6)
		'
		'Command7
		'
		Me.Command7.Location = New System.Drawing.Point(148, 20)
		Me.Command7.Name = "Command7"
		Me.Command7.Size = New System.Drawing.Size(136, 36)
		Me.Command7.TabIndex = 9
		Me.Command7.Text = "Liquidazione annuale in €"
		Me.Frame4.Controls.Add(Me.Command7)
		'
		'Frame3
		'
		Me.Frame3.Location = New System.Drawing.Point(308, 18)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Size = New System.Drawing.Size(144, 64)
		Me.Frame3.TabIndex = 10
		Me.Frame3.Text = "Stampe definitive"
		Me.Frame2.Controls.Add(Me.Frame3)
		'
		'Command9
		'
		Me.Command9.Location = New System.Drawing.Point(4, 20)
		Me.Command9.Name = "Command9"
		Me.Command9.Size = New System.Drawing.Size(136, 36)
		Me.Command9.TabIndex = 11
		Me.Command9.Text = "Liquidazione periodica in €"
		Me.Frame3.Controls.Add(Me.Command9)
		'
		'DataGrid1
		'
		Me.DataGrid1.Location = New System.Drawing.Point(12, 200)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.Size = New System.Drawing.Size(640, 240)
		Me.DataGrid1.TabIndex = 12
		Me.DataGrid1.AllowUserToAddRows = False
		'
		'Command3
		'
		Me.Command3.Location = New System.Drawing.Point(552, 448)
		Me.Command3.Name = "Command3"
		Me.Command3.Size = New System.Drawing.Size(100, 28)
		Me.Command3.TabIndex = 13
		Me.Command3.Text = "Esci"
		'
		'I_IvaPreparaStampe
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(664, 484)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame5)
		Me.Controls.Add(Me.Label21)
		Me.Name = "I_IvaPreparaStampe"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Liquidazione Iva"
		Me.Frame3.ResumeLayout(False)
		Me.Frame4.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame5.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

End Class
