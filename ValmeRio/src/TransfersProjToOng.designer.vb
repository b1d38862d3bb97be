Partial Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Lifo As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Combo7 As System.Windows.Forms.ComboBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents AmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents ExchangeRate_C As System.Windows.Forms.TextBox
    Public WithEvents Combo51 As System.Windows.Forms.ComboBox
    Public WithEvents CambiatiInforEuro As System.Windows.Forms.TextBox
    Public WithEvents DiffCambioCambiati As System.Windows.Forms.TextBox
    Public WithEvents received As System.Windows.Forms.TextBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label

    ' InitializeComponent: the controls its code uses, laid out as in TransfersHQCompensazioni, the form with the same controls.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Numerotransazione_D = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Lifo = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Combo7 = New System.Windows.Forms.ComboBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.AmountInCurrency = New System.Windows.Forms.TextBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.ExchangeRate_C = New System.Windows.Forms.TextBox()
        Me.Combo51 = New System.Windows.Forms.ComboBox()
        Me.CambiatiInforEuro = New System.Windows.Forms.TextBox()
        Me.DiffCambioCambiati = New System.Windows.Forms.TextBox()
        Me.received = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.ComboSede1 = New System.Windows.Forms.ComboBox()
        Me.DcBanca2 = New System.Windows.Forms.ComboBox()
        Me.DcDCambio = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Numerotransazione_D.Name = "Numerotransazione_D"
        Me.Numerotransazione_D.SetBounds(10, 568, 120, 20)
        Me.Controls.Add(Me.Numerotransazione_D)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(576, 16, 137, 57)
        Me.Command4.Text = "Command4"
        Me.Frame4.Controls.Add(Me.Command4)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(432, 16, 137, 57)
        Me.Command1.Text = "Command1"
        Me.Command1.Enabled = False
        Me.Frame4.Controls.Add(Me.Command1)
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.SetBounds(64, 34, 65, 20)
        Me.Numerotransazione_S.ReadOnly = True
        Me.Frame4.Controls.Add(Me.Numerotransazione_S)
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.SetBounds(136, 34, 65, 20)
        Me.Numerotransazione_C.ReadOnly = True
        Me.Frame4.Controls.Add(Me.Numerotransazione_C)
        Me.Label26.Name = "Label26"
        Me.Label26.SetBounds(8, 37, 49, 15)
        Me.Label26.Text = "Rkd Nr."
        Me.Frame4.Controls.Add(Me.Label26)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(57, 79, 217, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(321, 46, 401, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(254, 49, 66, 15)
        Me.Label2.Text = "Project"
        Me.Controls.Add(Me.Label2)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(1, 82, 57, 15)
        Me.Label22.Text = "Branch"
        Me.Controls.Add(Me.Label22)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(1, 123, 57, 15)
        Me.Label10.Text = "Field"
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-64, 0, 853, 30)
        Me.Label21.Text = "Compensations"
        Me.Controls.Add(Me.Label21)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(1, 49, 57, 15)
        Me.Label1.Text = "Date"
        Me.Controls.Add(Me.Label1)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(343, 8, 89, 37)
        Me.Label9.Text = "Contra Value LiFo  in  Euro"
        Me.Frame5.Controls.Add(Me.Label9)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(57, 120, 217, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(57, 46, 73, 20)
        Me.Controls.Add(Me.Iddate)
        Me.Lifo.Name = "Lifo"
        Me.Lifo.SetBounds(343, 48, 89, 20)
        Me.Lifo.ReadOnly = True
        Me.Frame5.Controls.Add(Me.Lifo)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(231, 48, 17, 17)
        Me.Check1.Text = "Check1"
        Me.Check1.Checked = True
        Me.Controls.Add(Me.Check1)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(138, 568, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.SetBounds(411, 182, 312, 21)
        Me.Combo4.Visible = False
        Me.Controls.Add(Me.Combo4)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.SetBounds(90, 209, 486, 21)
        Me.Controls.Add(Me.Combo7)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(170, 48, 89, 20)
        Me.NetTransferred.ReadOnly = True
        Me.Frame5.Controls.Add(Me.NetTransferred)
        Me.AmountInCurrency.Name = "AmountInCurrency"
        Me.AmountInCurrency.SetBounds(76, 48, 94, 20)
        Me.Frame5.Controls.Add(Me.AmountInCurrency)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(262, 48, 81, 20)
        Me.ExchangeRate.ReadOnly = True
        Me.Frame5.Controls.Add(Me.ExchangeRate)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.SetBounds(11, 48, 65, 21)
        Me.Frame5.Controls.Add(Me.DataCombo1)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(90, 157, 632, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(266, 568, 150, 20)
        Me.Controls.Add(Me.Label15)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(133, 49, 95, 15)
        Me.Label7.Text = "Use InforEuro"
        Me.Controls.Add(Me.Label7)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(2, 160, 88, 15)
        Me.Label14.Text = "Debit to"
        Me.Controls.Add(Me.Label14)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(2, 212, 88, 15)
        Me.Label13.Text = "Account"
        Me.Controls.Add(Me.Label13)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(73, 8, 97, 37)
        Me.Label6.Text = "Amount in Currency"
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(8, 28, 68, 17)
        Me.Label4.Text = "Currency"
        Me.Frame5.Controls.Add(Me.Label4)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(262, 8, 81, 37)
        Me.Label12.Text = "Exchange Rate"
        Me.Frame5.Controls.Add(Me.Label12)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(170, 8, 89, 37)
        Me.Label8.Text = "Contra Value in Euro "
        Me.Frame5.Controls.Add(Me.Label8)
        Me.ExchangeRate_C.Name = "ExchangeRate_C"
        Me.ExchangeRate_C.SetBounds(598, 103, 89, 20)
        Me.ExchangeRate_C.ReadOnly = True
        Me.Frame7.Controls.Add(Me.ExchangeRate_C)
        Me.Combo51.Name = "Combo51"
        Me.Combo51.SetBounds(424, 568, 200, 21)
        Me.Controls.Add(Me.Combo51)
        Me.CambiatiInforEuro.Name = "CambiatiInforEuro"
        Me.CambiatiInforEuro.SetBounds(226, 103, 89, 20)
        Me.CambiatiInforEuro.ReadOnly = True
        Me.Frame7.Controls.Add(Me.CambiatiInforEuro)
        Me.DiffCambioCambiati.Name = "DiffCambioCambiati"
        Me.DiffCambioCambiati.SetBounds(315, 103, 89, 20)
        Me.DiffCambioCambiati.ReadOnly = True
        Me.Frame7.Controls.Add(Me.DiffCambioCambiati)
        Me.received.Name = "received"
        Me.received.SetBounds(501, 103, 97, 20)
        Me.Frame7.Controls.Add(Me.received)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(129, 103, 97, 20)
        Me.Frame7.Controls.Add(Me.grossbirr)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(404, 103, 97, 20)
        Me.Frame7.Controls.Add(Me.Bankcharges)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(56, 102, 73, 21)
        Me.Frame7.Controls.Add(Me.DataCombo2)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.SetBounds(632, 568, 200, 21)
        Me.Controls.Add(Me.DataCombo4)
        Me.ComboSedeAmm1.Name = "ComboSedeAmm1"
        Me.ComboSedeAmm1.SetBounds(417, 45, 200, 21)
        Me.Frame7.Controls.Add(Me.ComboSedeAmm1)
        Me.ComboSede1.Name = "ComboSede1"
        Me.ComboSede1.SetBounds(128, 45, 200, 21)
        Me.Frame7.Controls.Add(Me.ComboSede1)
        Me.DcBanca2.Name = "DcBanca2"
        Me.DcBanca2.SetBounds(128, 130, 369, 21)
        Me.Frame7.Controls.Add(Me.DcBanca2)
        Me.DcDCambio.Name = "DcDCambio"
        Me.DcDCambio.SetBounds(128, 178, 369, 21)
        Me.Frame7.Controls.Add(Me.DcDCambio)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(128, 154, 369, 21)
        Me.Frame7.Controls.Add(Me.DcSpese)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(598, 83, 89, 17)
        Me.Label19.Text = "Exchange Rate"
        Me.Frame7.Controls.Add(Me.Label19)
        Me.Label16.Name = "Label16"
        Me.Label16.SetBounds(8, 19, 113, 15)
        Me.Label16.Text = "Project"
        Me.Frame7.Controls.Add(Me.Label16)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(8, 48, 113, 15)
        Me.Label3.Text = "Branch"
        Me.Frame7.Controls.Add(Me.Label3)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(352, 48, 57, 15)
        Me.Label11.Text = "Field"
        Me.Frame7.Controls.Add(Me.Label11)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(129, 83, 97, 17)
        Me.Label20.Text = "Received"
        Me.Frame7.Controls.Add(Me.Label20)
        Me.Label23.Name = "Label23"
        Me.Label23.SetBounds(56, 83, 73, 17)
        Me.Label23.Text = "Currency"
        Me.Frame7.Controls.Add(Me.Label23)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(8, 157, 113, 15)
        Me.Label24.Text = "Expenditure"
        Me.Frame7.Controls.Add(Me.Label24)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(8, 133, 113, 15)
        Me.Label25.Text = "Credit to"
        Me.Frame7.Controls.Add(Me.Label25)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(315, 83, 89, 17)
        Me.Label31.Text = "Difference"
        Me.Frame7.Controls.Add(Me.Label31)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(234, 83, 81, 17)
        Me.Label32.Text = "InforEuro"
        Me.Frame7.Controls.Add(Me.Label32)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(840, 568, 150, 20)
        Me.Controls.Add(Me.Label27)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(404, 83, 97, 17)
        Me.Label18.Text = "Local Expenditure"
        Me.Frame7.Controls.Add(Me.Label18)
        Me.Label17.Name = "Label17"
        Me.Label17.SetBounds(501, 83, 97, 17)
        Me.Label17.Text = "Net received"
        Me.Frame7.Controls.Add(Me.Label17)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(8, 181, 113, 15)
        Me.Label30.Text = "Change difference"
        Me.Frame7.Controls.Add(Me.Label30)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.SetBounds(2, 477, 721, 81)
        Me.Frame4.Text = "Frame4"
        Me.Controls.Add(Me.Frame4)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.SetBounds(282, 71, 440, 80)
        Me.Frame5.Text = "Change"
        Me.Controls.Add(Me.Frame5)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.SetBounds(4, 250, 719, 221)
        Me.Frame7.Text = "Currency received"
        Me.Controls.Add(Me.Frame7)
        Me.ClientSize = New System.Drawing.Size(1005, 604)
        Me.Name = "TransfersProjToOng"
        Me.Text = "TransfersProjToOng"
        Me.ResumeLayout(False)
    End Sub
End Class
