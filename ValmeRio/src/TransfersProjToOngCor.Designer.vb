Partial Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Public WithEvents DataCombo4 As ComboBox
    Public WithEvents ComboSedeAmm1 As ComboBox
    Public WithEvents ComboSede1 As ComboBox
    Public WithEvents DcBanca2 As ComboBox
    Public WithEvents DcDCambio As ComboBox
    Public WithEvents DcSpese As ComboBox
    Public WithEvents Label30 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label32 As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label27 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label19 As Label
    Public WithEvents Frame7 As GroupBox
    Public WithEvents ExchangeRate As TextBox
    Public WithEvents AmountInCurrency As TextBox
    Public WithEvents NetTransferred As TextBox
    Public WithEvents Combo7 As ComboBox
    Public WithEvents Combo4 As ComboBox
    Public WithEvents Description As TextBox
    Public WithEvents Check1 As CheckBox
    Public WithEvents Lifo As TextBox
    Public WithEvents DataCombo1 As ComboBox
    Public WithEvents DCBanca1 As ComboBox
    Public WithEvents Label8 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Frame5 As GroupBox
    Public WithEvents Iddate As TextBox
    Public WithEvents Check2 As CheckBox
    Public WithEvents Numerotransazione_D As TextBox
    Public WithEvents Numerotransazione_C As TextBox
    Public WithEvents Command4 As Button
    Public WithEvents Command1 As Button
    Public WithEvents Numerotransazione_S As TextBox
    Public WithEvents Label26 As Label
    Public WithEvents Frame4 As GroupBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcProgetto As ComboBox

    ' InitializeComponent: the controls its code uses, laid out as in TransfersHQCompensazioniCorr, the form with the same controls.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.ComboSede1 = New System.Windows.Forms.ComboBox()
        Me.DcBanca2 = New System.Windows.Forms.ComboBox()
        Me.DcDCambio = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.AmountInCurrency = New System.Windows.Forms.TextBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Combo7 = New System.Windows.Forms.ComboBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Lifo = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Numerotransazione_D = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.received = New System.Windows.Forms.TextBox()
        Me.DiffCambioCambiati = New System.Windows.Forms.TextBox()
        Me.CambiatiInforEuro = New System.Windows.Forms.TextBox()
        Me.Combo51 = New System.Windows.Forms.ComboBox()
        Me.ExchangeRate_C = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(7, 35, 57, 15)
        Me.Label1.Text = "Date"
        Me.Controls.Add(Me.Label1)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(150, 35, 83, 15)
        Me.Label2.Text = "Project"
        Me.Controls.Add(Me.Label2)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(7, 69, 57, 15)
        Me.Label22.Text = "Branch"
        Me.Controls.Add(Me.Label22)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(7, 103, 57, 15)
        Me.Label10.Text = "Field"
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-100, 0, 961, 29)
        Me.Label21.Text = "Compensazioni"
        Me.Controls.Add(Me.Label21)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.SetBounds(10, 522, 200, 21)
        Me.Controls.Add(Me.DataCombo4)
        Me.ComboSedeAmm1.Name = "ComboSedeAmm1"
        Me.ComboSedeAmm1.SetBounds(392, 45, 200, 21)
        Me.Frame7.Controls.Add(Me.ComboSedeAmm1)
        Me.ComboSede1.Name = "ComboSede1"
        Me.ComboSede1.SetBounds(128, 45, 200, 21)
        Me.Frame7.Controls.Add(Me.ComboSede1)
        Me.DcBanca2.Name = "DcBanca2"
        Me.DcBanca2.SetBounds(128, 131, 377, 21)
        Me.Frame7.Controls.Add(Me.DcBanca2)
        Me.DcDCambio.Name = "DcDCambio"
        Me.DcDCambio.SetBounds(128, 179, 377, 21)
        Me.Frame7.Controls.Add(Me.DcDCambio)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(128, 155, 377, 21)
        Me.Frame7.Controls.Add(Me.DcSpese)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(8, 182, 113, 15)
        Me.Label30.Text = "Change difference"
        Me.Frame7.Controls.Add(Me.Label30)
        Me.Label17.Name = "Label17"
        Me.Label17.SetBounds(500, 72, 97, 29)
        Me.Label17.Text = "Net received"
        Me.Frame7.Controls.Add(Me.Label17)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(403, 64, 97, 37)
        Me.Label18.Text = "Local Expenditure"
        Me.Frame7.Controls.Add(Me.Label18)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(233, 72, 81, 29)
        Me.Label32.Text = "InforEuro"
        Me.Frame7.Controls.Add(Me.Label32)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(314, 72, 89, 29)
        Me.Label31.Text = "Difference"
        Me.Frame7.Controls.Add(Me.Label31)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(218, 522, 150, 20)
        Me.Controls.Add(Me.Label27)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(8, 134, 113, 15)
        Me.Label25.Text = "Credit to"
        Me.Frame7.Controls.Add(Me.Label25)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(8, 158, 113, 15)
        Me.Label24.Text = "Expenditure"
        Me.Frame7.Controls.Add(Me.Label24)
        Me.Label23.Name = "Label23"
        Me.Label23.SetBounds(56, 72, 73, 29)
        Me.Label23.Text = "Currency"
        Me.Frame7.Controls.Add(Me.Label23)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(128, 72, 97, 29)
        Me.Label20.Text = "Received"
        Me.Frame7.Controls.Add(Me.Label20)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(334, 48, 51, 15)
        Me.Label11.Text = "Field"
        Me.Frame7.Controls.Add(Me.Label11)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(8, 48, 113, 15)
        Me.Label3.Text = "Branch"
        Me.Frame7.Controls.Add(Me.Label3)
        Me.Label16.Name = "Label16"
        Me.Label16.SetBounds(8, 19, 113, 15)
        Me.Label16.Text = "Project"
        Me.Frame7.Controls.Add(Me.Label16)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(600, 64, 89, 37)
        Me.Label19.Text = "Exchange Rate"
        Me.Frame7.Controls.Add(Me.Label19)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(270, 47, 81, 20)
        Me.ExchangeRate.ReadOnly = True
        Me.Frame5.Controls.Add(Me.ExchangeRate)
        Me.AmountInCurrency.Name = "AmountInCurrency"
        Me.AmountInCurrency.SetBounds(82, 47, 97, 20)
        Me.Frame5.Controls.Add(Me.AmountInCurrency)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(180, 47, 89, 20)
        Me.Frame5.Controls.Add(Me.NetTransferred)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.SetBounds(437, 158, 313, 21)
        Me.Controls.Add(Me.Combo7)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.SetBounds(589, 158, 165, 21)
        Me.Combo4.Visible = False
        Me.Controls.Add(Me.Combo4)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(376, 522, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(504, 522, 180, 20)
        Me.Check1.Text = "Check1"
        Me.Controls.Add(Me.Check1)
        Me.Lifo.Name = "Lifo"
        Me.Lifo.SetBounds(352, 47, 89, 20)
        Me.Lifo.ReadOnly = True
        Me.Frame5.Controls.Add(Me.Lifo)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.SetBounds(8, 46, 73, 21)
        Me.Frame5.Controls.Add(Me.DataCombo1)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(119, 134, 635, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(180, 8, 89, 36)
        Me.Label8.Text = "Contra Value in Euro "
        Me.Frame5.Controls.Add(Me.Label8)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(270, 8, 81, 36)
        Me.Label12.Text = "Exchange Rate"
        Me.Frame5.Controls.Add(Me.Label12)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(8, 27, 68, 17)
        Me.Label4.Text = "Currency"
        Me.Frame5.Controls.Add(Me.Label4)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(82, 8, 97, 36)
        Me.Label6.Text = "Amount in Currency"
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(461, 156, 133, 24)
        Me.Label13.Text = "Account"
        Me.Label13.Visible = False
        Me.Controls.Add(Me.Label13)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(7, 137, 106, 15)
        Me.Label14.Text = "Debit to"
        Me.Controls.Add(Me.Label14)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(352, 8, 89, 36)
        Me.Label9.Text = "Contra Value LiFo  in Euro"
        Me.Frame5.Controls.Add(Me.Label9)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(692, 522, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(10, 549, 150, 20)
        Me.Controls.Add(Me.Label15)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(63, 32, 81, 20)
        Me.Controls.Add(Me.Iddate)
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(408, 38, 17, 17)
        Me.Check2.Text = "Check2"
        Me.Check2.Checked = True
        Me.Frame4.Controls.Add(Me.Check2)
        Me.Numerotransazione_D.Name = "Numerotransazione_D"
        Me.Numerotransazione_D.SetBounds(184, 36, 65, 20)
        Me.Numerotransazione_D.ReadOnly = True
        Me.Frame4.Controls.Add(Me.Numerotransazione_D)
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.SetBounds(120, 36, 65, 20)
        Me.Numerotransazione_C.ReadOnly = True
        Me.Frame4.Controls.Add(Me.Numerotransazione_C)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(594, 18, 137, 57)
        Me.Command4.Text = "Command4"
        Me.Frame4.Controls.Add(Me.Command4)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(450, 18, 137, 57)
        Me.Command1.Text = "Command1"
        Me.Command1.Enabled = False
        Me.Frame4.Controls.Add(Me.Command1)
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.SetBounds(56, 36, 65, 20)
        Me.Numerotransazione_S.ReadOnly = True
        Me.Frame4.Controls.Add(Me.Numerotransazione_S)
        Me.Label26.Name = "Label26"
        Me.Label26.SetBounds(8, 39, 49, 15)
        Me.Label26.Text = "Rkd Nr."
        Me.Frame4.Controls.Add(Me.Label26)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(63, 100, 209, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(63, 66, 209, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(232, 32, 488, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(0, 2, 41, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(403, 101, 97, 20)
        Me.Frame7.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(128, 101, 97, 20)
        Me.Frame7.Controls.Add(Me.grossbirr)
        Me.received.Name = "received"
        Me.received.SetBounds(500, 101, 97, 20)
        Me.Frame7.Controls.Add(Me.received)
        Me.DiffCambioCambiati.Name = "DiffCambioCambiati"
        Me.DiffCambioCambiati.SetBounds(314, 101, 89, 20)
        Me.DiffCambioCambiati.ReadOnly = True
        Me.Frame7.Controls.Add(Me.DiffCambioCambiati)
        Me.CambiatiInforEuro.Name = "CambiatiInforEuro"
        Me.CambiatiInforEuro.SetBounds(225, 101, 89, 20)
        Me.CambiatiInforEuro.ReadOnly = True
        Me.Frame7.Controls.Add(Me.CambiatiInforEuro)
        Me.Combo51.Name = "Combo51"
        Me.Combo51.SetBounds(168, 549, 200, 21)
        Me.Controls.Add(Me.Combo51)
        Me.ExchangeRate_C.Name = "ExchangeRate_C"
        Me.ExchangeRate_C.SetBounds(597, 101, 89, 20)
        Me.ExchangeRate_C.ReadOnly = True
        Me.Frame7.Controls.Add(Me.ExchangeRate_C)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(56, 101, 73, 21)
        Me.Frame7.Controls.Add(Me.DataCombo2)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.SetBounds(7, 202, 747, 223)
        Me.Frame7.Text = "Currency received"
        Me.Controls.Add(Me.Frame7)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.SetBounds(306, 55, 448, 76)
        Me.Frame5.Text = "Change"
        Me.Controls.Add(Me.Frame5)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.SetBounds(7, 431, 747, 81)
        Me.Frame4.Text = "Frame4"
        Me.Controls.Add(Me.Frame4)
        Me.ClientSize = New System.Drawing.Size(876, 585)
        Me.Name = "TransfersProjToOngCor"
        Me.Text = "TransfersProjToOngCor"
        Me.ResumeLayout(False)
    End Sub
End Class
