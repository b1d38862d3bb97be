Partial Friend Class TransferhqLocoIncassoDonor
	Inherits System.Windows.Forms.Form
#Region "Codice generato da progettazione Windows Form "
	Public WithEvents NetTransferred As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
#End Region

    ' InitializeComponent: the controls its code uses, laid out as in TransferhqLocoIncassoDonorCorr, the form with the same controls.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.NumerotransazioneIncasso = New System.Windows.Forms.TextBox()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Combo7 = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.SetBounds(218, 404, 120, 20)
        Me.Controls.Add(Me.TextBox1)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(346, 404, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(504, 404, 150, 20)
        Me.Controls.Add(Me.Label15)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(662, 404, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(820, 404, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(10, 470, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(12, 16, 140, 20)
        Me.Frame1.Controls.Add(Me.NetTransferred)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.SetBounds(90, 16, 89, 21)
        Me.Frame4.Controls.Add(Me.DataCombo3)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(191, 19, 74, 15)
        Me.Label8.Text = "Net Cashed"
        Me.Frame4.Controls.Add(Me.Label8)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(8, 19, 76, 15)
        Me.Label18.Text = "Currency"
        Me.Frame4.Controls.Add(Me.Label18)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(429, 337, 153, 57)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(9, 349, 113, 15)
        Me.Label4.Text = "Record no."
        Me.Controls.Add(Me.Label4)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(9, 375, 113, 15)
        Me.Label11.Text = "Record no."
        Me.Controls.Add(Me.Label11)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-195, 0, 977, 28)
        Me.Label21.Text = "Cash from Donor"
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(0, 2, 41, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.NumerotransazioneIncasso.Name = "NumerotransazioneIncasso"
        Me.NumerotransazioneIncasso.SetBounds(121, 346, 65, 20)
        Me.NumerotransazioneIncasso.ReadOnly = true
        Me.Controls.Add(Me.NumerotransazioneIncasso)
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.SetBounds(121, 372, 65, 20)
        Me.Numerotransazione.ReadOnly = true
        Me.Controls.Add(Me.Numerotransazione)
        Me.V_sede.Name = "V_sede"
        Me.V_sede.SetBounds(0, 0, 73, 20)
        Me.V_sede.Visible = false
        Me.V_sede.Enabled = false
        Me.Controls.Add(Me.V_sede)
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.SetBounds(0, 0, 73, 20)
        Me.v_progetto.Visible = false
        Me.v_progetto.Enabled = false
        Me.Controls.Add(Me.v_progetto)
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.SetBounds(0, 0, 73, 20)
        Me.v_Valuta.Visible = false
        Me.v_Valuta.Enabled = false
        Me.Controls.Add(Me.v_Valuta)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(263, 337, 153, 57)
        Me.Command1.Text = "Command1"
        Me.Command1.Enabled = false
        Me.Controls.Add(Me.Command1)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(175, 39, 388, 20)
        Me.Frame5.Controls.Add(Me.Description)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.SetBounds(175, 17, 388, 20)
        Me.Combo7.ReadOnly = true
        Me.Frame5.Controls.Add(Me.Combo7)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(175, 85, 388, 21)
        Me.DataCombo2.Visible = false
        Me.Frame5.Controls.Add(Me.DataCombo2)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(175, 61, 388, 21)
        Me.Frame5.Controls.Add(Me.DCBanca1)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(8, 42, 161, 15)
        Me.Label9.Text = "Description"
        Me.Frame5.Controls.Add(Me.Label9)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(8, 88, 161, 15)
        Me.Label6.Text = "Donor"
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(8, 20, 161, 15)
        Me.Label3.Text = "Account Payable v/Donor"
        Me.Frame5.Controls.Add(Me.Label3)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(8, 64, 161, 15)
        Me.Label13.Text = "To Account"
        Me.Frame5.Controls.Add(Me.Label13)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(72, 16, 81, 20)
        Me.Frame2.Controls.Add(Me.Iddate)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(390, 64, 163, 21)
        Me.Frame2.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(72, 64, 163, 21)
        Me.Frame2.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(72, 39, 481, 21)
        Me.Frame2.Controls.Add(Me.DcProgetto)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(241, 67, 124, 15)
        Me.Label5.Text = "Field charged"
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(8, 67, 58, 15)
        Me.Label22.Text = "Branch"
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(8, 42, 58, 15)
        Me.Label2.Text = "Project"
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(8, 19, 49, 15)
        Me.Label1.Text = "Date"
        Me.Frame2.Controls.Add(Me.Label1)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(271, 35, 128, 20)
        Me.ExchangeRate.ReadOnly = true
        Me.Frame4.Controls.Add(Me.ExchangeRate)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(271, 16, 128, 20)
        Me.Frame4.Controls.Add(Me.grossbirr)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.SetBounds(10, 404, 200, 60)
        Me.Controls.Add(Me.GroupBox1)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.SetBounds(405, 8, 165, 49)
        Me.Frame1.Text = "Contra Value in Euro"
        Me.Frame4.Controls.Add(Me.Frame1)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.SetBounds(7, 136, 573, 65)
        Me.Frame4.Text = "Frame4"
        Me.Controls.Add(Me.Frame4)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.SetBounds(7, 200, 573, 126)
        Me.Frame5.Text = "Frame5"
        Me.Controls.Add(Me.Frame5)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.SetBounds(7, 32, 573, 106)
        Me.Frame2.Text = "Frame2"
        Me.Controls.Add(Me.Frame2)
        Me.ClientSize = New System.Drawing.Size(985, 505)
        Me.Name = "TransferhqLocoIncassoDonor"
        Me.Text = "TransferhqLocoIncassoDonor"
        Me.ResumeLayout(False)
    End Sub
End Class
