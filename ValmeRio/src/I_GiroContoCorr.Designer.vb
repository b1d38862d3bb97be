Partial Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out in rows.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Option15 = New System.Windows.Forms.RadioButton()
        Me.Option14 = New System.Windows.Forms.RadioButton()
        Me.Option13 = New System.Windows.Forms.RadioButton()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.V_Valuta = New System.Windows.Forms.TextBox()
        Me.V_Euro = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.ComboSede1 = New System.Windows.Forms.ComboBox()
        Me.DcProgetto1 = New System.Windows.Forms.ComboBox()
        Me.DcCredito = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.DC_Valuta = New System.Windows.Forms.ComboBox()
        Me.DcCTransitorio = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DCDebito = New System.Windows.Forms.ComboBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(10, 10, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.Option15.Name = "Option15"
        Me.Option15.SetBounds(198, 10, 180, 20)
        Me.Option15.Text = "Option15"
        Me.Controls.Add(Me.Option15)
        Me.Option14.Name = "Option14"
        Me.Option14.SetBounds(386, 10, 180, 20)
        Me.Option14.Text = "Option14"
        Me.Controls.Add(Me.Option14)
        Me.Option13.Name = "Option13"
        Me.Option13.SetBounds(574, 10, 180, 20)
        Me.Option13.Text = "Option13"
        Me.Controls.Add(Me.Option13)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(168, 36, 120, 20)
        Me.Controls.Add(Me.Descrizione)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(296, 36, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(454, 36, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.SetBounds(612, 36, 120, 20)
        Me.Controls.Add(Me.Numerotransazione_C)
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.SetBounds(168, 72, 120, 20)
        Me.Controls.Add(Me.Numerotransazione_S)
        Me.V_Valuta.Name = "V_Valuta"
        Me.V_Valuta.SetBounds(454, 72, 120, 20)
        Me.Controls.Add(Me.V_Valuta)
        Me.V_Euro.Name = "V_Euro"
        Me.V_Euro.SetBounds(740, 72, 120, 20)
        Me.Controls.Add(Me.V_Euro)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(168, 98, 120, 20)
        Me.Controls.Add(Me.Iddate)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(296, 98, 200, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(662, 98, 200, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.Option10.Name = "Option10"
        Me.Option10.SetBounds(10, 125, 180, 20)
        Me.Option10.Text = "Option10"
        Me.Controls.Add(Me.Option10)
        Me.Option11.Name = "Option11"
        Me.Option11.SetBounds(198, 125, 180, 20)
        Me.Option11.Text = "Option11"
        Me.Controls.Add(Me.Option11)
        Me.Option12.Name = "Option12"
        Me.Option12.SetBounds(386, 125, 180, 20)
        Me.Option12.Text = "Option12"
        Me.Controls.Add(Me.Option12)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.SetBounds(574, 125, 200, 21)
        Me.Controls.Add(Me.DataCombo4)
        Me.ComboSedeAmm1.Name = "ComboSedeAmm1"
        Me.ComboSedeAmm1.SetBounds(782, 125, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm1)
        Me.ComboSede1.Name = "ComboSede1"
        Me.ComboSede1.SetBounds(168, 152, 200, 21)
        Me.Controls.Add(Me.ComboSede1)
        Me.DcProgetto1.Name = "DcProgetto1"
        Me.DcProgetto1.SetBounds(534, 152, 200, 21)
        Me.Controls.Add(Me.DcProgetto1)
        Me.DcCredito.Name = "DcCredito"
        Me.DcCredito.SetBounds(742, 152, 200, 21)
        Me.Controls.Add(Me.DcCredito)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(10, 179, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(376, 152, 150, 20)
        Me.Controls.Add(Me.Label24)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(168, 179, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label16.Name = "Label16"
        Me.Label16.SetBounds(504, 98, 150, 20)
        Me.Controls.Add(Me.Label16)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(10, 232, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(326, 179, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(484, 179, 150, 20)
        Me.Controls.Add(Me.Label25)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(642, 179, 150, 20)
        Me.Controls.Add(Me.Label27)
        Me.DC_Valuta.Name = "DC_Valuta"
        Me.DC_Valuta.SetBounds(168, 205, 200, 21)
        Me.Controls.Add(Me.DC_Valuta)
        Me.DcCTransitorio.Name = "DcCTransitorio"
        Me.DcCTransitorio.SetBounds(534, 205, 200, 21)
        Me.Controls.Add(Me.DcCTransitorio)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(168, 232, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.DCDebito.Name = "DCDebito"
        Me.DCDebito.SetBounds(534, 232, 200, 21)
        Me.Controls.Add(Me.DCDebito)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(742, 232, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(10, 259, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Label29.Name = "Label29"
        Me.Label29.SetBounds(168, 259, 150, 20)
        Me.Controls.Add(Me.Label29)
        Me.Label28.Name = "Label28"
        Me.Label28.SetBounds(326, 259, 150, 20)
        Me.Controls.Add(Me.Label28)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(484, 259, 150, 20)
        Me.Controls.Add(Me.Label32)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(642, 259, 150, 20)
        Me.Controls.Add(Me.Label31)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(376, 232, 150, 20)
        Me.Controls.Add(Me.Label30)
        Me.Label26.Name = "Label26"
        Me.Label26.SetBounds(10, 72, 150, 20)
        Me.Controls.Add(Me.Label26)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(582, 72, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(10, 205, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(296, 72, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(10, 36, 150, 20)
        Me.Controls.Add(Me.Label5)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(800, 259, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 98, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(10, 285, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(10, 152, 150, 20)
        Me.Controls.Add(Me.Label22)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(168, 285, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(376, 205, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ClientSize = New System.Drawing.Size(997, 320)
        Me.Name = "I_GiroContoCorr"
        Me.Text = "I_GiroContoCorr"
        Me.ResumeLayout(False)
    End Sub
End Class
