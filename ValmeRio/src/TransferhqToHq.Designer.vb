Partial Class TransferhqToHq
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ' InitializeComponent: the controls its code uses, laid out in rows.
    Public WithEvents Command4 As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.IdDataBilancio = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.received = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DcTransfer = New System.Windows.Forms.ComboBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(10, 10, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(168, 10, 200, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(534, 10, 200, 21)
        Me.Controls.Add(Me.DcSpese)
        Me.IdDataBilancio.Name = "IdDataBilancio"
        Me.IdDataBilancio.SetBounds(168, 46, 120, 20)
        Me.Controls.Add(Me.IdDataBilancio)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(296, 46, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(662, 46, 200, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(168, 73, 200, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(534, 73, 120, 20)
        Me.Controls.Add(Me.NetTransferred)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(820, 73, 120, 20)
        Me.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(168, 100, 120, 20)
        Me.Controls.Add(Me.grossbirr)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(454, 100, 120, 20)
        Me.Controls.Add(Me.ExchangeRate)
        Me.received.Name = "received"
        Me.received.SetBounds(740, 100, 120, 20)
        Me.Controls.Add(Me.received)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.SetBounds(10, 126, 200, 21)
        Me.Controls.Add(Me.DataCombo3)
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.SetBounds(376, 126, 120, 20)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(504, 126, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(850, 126, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(10, 153, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.DcTransfer.Name = "DcTransfer"
        Me.DcTransfer.SetBounds(376, 153, 200, 21)
        Me.Controls.Add(Me.DcTransfer)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(742, 153, 120, 20)
        Me.Controls.Add(Me.Iddate)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(10, 180, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(692, 126, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(10, 73, 150, 20)
        Me.Controls.Add(Me.Label13)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(218, 180, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(218, 153, 150, 20)
        Me.Controls.Add(Me.Label20)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(662, 73, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Label15.Name = "Label15"
        Me.Label15.SetBounds(584, 153, 150, 20)
        Me.Controls.Add(Me.Label15)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(376, 180, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(504, 46, 150, 20)
        Me.Controls.Add(Me.Label22)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(534, 180, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 46, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(376, 73, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(296, 100, 150, 20)
        Me.Controls.Add(Me.Label19)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(10, 100, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(376, 10, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(692, 180, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(10, 207, 150, 20)
        Me.Controls.Add(Me.Label18)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(218, 126, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(582, 100, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(168, 207, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(326, 207, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.ClientSize = New System.Drawing.Size(985, 252)
        Me.Name = "TransferhqToHq"
        Me.Text = "TransferhqToHq"
        Me.ResumeLayout(False)
    End Sub
End Class
