Partial Class TransfersAcquistoValutaCorr
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out as in TransfersAcquistoValuta, the form with the same controls.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.NettoCambiato = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.AmountInEuro = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.DcBanca2 = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(264, 92, 138, 15)
        Me.Label10.Text = "Field"
        Me.Controls.Add(Me.Label10)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(8, 150, 97, 15)
        Me.Label18.Text = "Exp. in €"
        Me.Controls.Add(Me.Label18)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(104, 225, 97, 15)
        Me.Label20.Text = "Gross received"
        Me.Controls.Add(Me.Label20)
        Me.Label23.Name = "Label23"
        Me.Label23.SetBounds(8, 225, 73, 15)
        Me.Label23.Text = "Currency"
        Me.Controls.Add(Me.Label23)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(112, 150, 441, 15)
        Me.Label24.Text = "Expenditures"
        Me.Controls.Add(Me.Label24)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(208, 225, 329, 15)
        Me.Label25.Text = "Account to be credited"
        Me.Controls.Add(Me.Label25)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-201, 0, 961, 28)
        Me.Label21.Text = "Purchase of foreign currency"
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(0, 2, 41, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(10, 349, 180, 20)
        Me.Check2.Text = "Check2"
        Me.Controls.Add(Me.Check2)
        Me.NettoCambiato.Name = "NettoCambiato"
        Me.NettoCambiato.SetBounds(8, 203, 97, 20)
        Me.NettoCambiato.ReadOnly = True
        Me.Controls.Add(Me.NettoCambiato)
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.SetBounds(239, 295, 65, 20)
        Me.Numerotransazione_S.ReadOnly = True
        Me.Controls.Add(Me.Numerotransazione_S)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(447, 282, 105, 57)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.SetBounds(239, 317, 65, 20)
        Me.Numerotransazione_C.ReadOnly = True
        Me.Controls.Add(Me.Numerotransazione_C)
        Me.AmountInEuro.Name = "AmountInEuro"
        Me.AmountInEuro.SetBounds(8, 131, 97, 20)
        Me.Controls.Add(Me.AmountInEuro)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(112, 39, 73, 20)
        Me.Controls.Add(Me.Iddate)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(8, 167, 97, 20)
        Me.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(104, 243, 97, 20)
        Me.Controls.Add(Me.grossbirr)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(8, 242, 73, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(327, 282, 105, 57)
        Me.Command1.Text = "Command1"
        Me.Command1.Enabled = False
        Me.Controls.Add(Me.Command1)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.SetBounds(112, 202, 441, 21)
        Me.Controls.Add(Me.DataCombo4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(408, 88, 145, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(112, 88, 145, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(112, 61, 441, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(112, 130, 441, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.DcBanca2.Name = "DcBanca2"
        Me.DcBanca2.SetBounds(208, 242, 344, 21)
        Me.Controls.Add(Me.DcBanca2)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(112, 166, 441, 21)
        Me.Controls.Add(Me.DcSpese)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(112, 186, 65, 15)
        Me.Label27.Text = "BADGE"
        Me.Controls.Add(Me.Label27)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(8, 186, 97, 15)
        Me.Label3.Text = "Net Amount €"
        Me.Controls.Add(Me.Label3)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(131, 298, 102, 15)
        Me.Label15.Text = "Transaction Nr."
        Me.Controls.Add(Me.Label15)
        Me.Label26.Name = "Label26"
        Me.Label26.SetBounds(131, 320, 102, 15)
        Me.Label26.Text = "Transaction Nr."
        Me.Controls.Add(Me.Label26)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(112, 114, 320, 15)
        Me.Label14.Text = "Account to be debited"
        Me.Controls.Add(Me.Label14)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(8, 114, 98, 15)
        Me.Label6.Text = "Amount in Euro"
        Me.Controls.Add(Me.Label6)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(8, 42, 98, 15)
        Me.Label1.Text = "Date"
        Me.Controls.Add(Me.Label1)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(8, 65, 98, 15)
        Me.Label2.Text = "Project"
        Me.Controls.Add(Me.Label2)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(8, 92, 98, 15)
        Me.Label22.Text = "Branch"
        Me.Controls.Add(Me.Label22)
        Me.ClientSize = New System.Drawing.Size(775, 384)
        Me.Name = "TransfersAcquistoValutaCorr"
        Me.Text = "TransfersAcquistoValutaCorr"
        Me.ResumeLayout(False)
    End Sub
End Class
