Partial Class TransfersLoanHq
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out in rows.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.received = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.DcTransfer = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.IdDataBilancio = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(168, 10, 120, 20)
        Me.Controls.Add(Me.NetTransferred)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(454, 10, 120, 20)
        Me.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(740, 10, 120, 20)
        Me.Controls.Add(Me.grossbirr)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(168, 36, 120, 20)
        Me.Controls.Add(Me.ExchangeRate)
        Me.received.Name = "received"
        Me.received.SetBounds(454, 36, 120, 20)
        Me.Controls.Add(Me.received)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.SetBounds(582, 36, 200, 21)
        Me.Controls.Add(Me.DataCombo3)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(10, 10, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(10, 36, 150, 20)
        Me.Controls.Add(Me.Label19)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(582, 10, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(296, 10, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(790, 36, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(612, 99, 150, 20)
        Me.Controls.Add(Me.Label18)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(376, 63, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(296, 36, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(198, 99, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(10, 63, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(218, 63, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.SetBounds(534, 63, 120, 20)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(662, 63, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(10, 99, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.V_sede.Name = "V_sede"
        Me.V_sede.SetBounds(356, 99, 120, 20)
        Me.Controls.Add(Me.V_sede)
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.SetBounds(484, 99, 120, 20)
        Me.Controls.Add(Me.v_progetto)
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.SetBounds(770, 99, 120, 20)
        Me.Controls.Add(Me.v_Valuta)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(168, 125, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(296, 125, 200, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(662, 125, 200, 21)
        Me.Controls.Add(Me.DcSpese)
        Me.DcTransfer.Name = "DcTransfer"
        Me.DcTransfer.SetBounds(168, 152, 200, 21)
        Me.Controls.Add(Me.DcTransfer)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(10, 125, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(504, 125, 150, 20)
        Me.Controls.Add(Me.Label13)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(10, 152, 150, 20)
        Me.Controls.Add(Me.Label20)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(376, 152, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(692, 152, 120, 20)
        Me.Controls.Add(Me.Iddate)
        Me.IdDataBilancio.Name = "IdDataBilancio"
        Me.IdDataBilancio.SetBounds(168, 179, 120, 20)
        Me.Controls.Add(Me.IdDataBilancio)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(296, 179, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(662, 179, 200, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(168, 206, 200, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(534, 152, 150, 20)
        Me.Controls.Add(Me.Label15)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(376, 206, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(504, 179, 150, 20)
        Me.Controls.Add(Me.Label22)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(10, 206, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 179, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.ClientSize = New System.Drawing.Size(955, 242)
        Me.Name = "TransfersLoanHq"
        Me.Text = "TransfersLoanHq"
        Me.ResumeLayout(False)
    End Sub
End Class
