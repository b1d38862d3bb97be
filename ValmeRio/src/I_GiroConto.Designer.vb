Partial Class I_GiroConto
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
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.V_Valuta = New System.Windows.Forms.TextBox()
        Me.V_Euro = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm1 = New System.Windows.Forms.ComboBox()
        Me.DcProgetto1 = New System.Windows.Forms.ComboBox()
        Me.DC_Valuta = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.ComboSede1 = New System.Windows.Forms.ComboBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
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
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Option15 = New System.Windows.Forms.RadioButton()
        Me.Option14 = New System.Windows.Forms.RadioButton()
        Me.Option13 = New System.Windows.Forms.RadioButton()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.DcCredito = New System.Windows.Forms.ComboBox()
        Me.DcCTransitorio = New System.Windows.Forms.ComboBox()
        Me.DCDebito = New System.Windows.Forms.ComboBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(10, 10, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.V_Valuta.Name = "V_Valuta"
        Me.V_Valuta.SetBounds(356, 10, 120, 20)
        Me.Controls.Add(Me.V_Valuta)
        Me.V_Euro.Name = "V_Euro"
        Me.V_Euro.SetBounds(642, 10, 120, 20)
        Me.Controls.Add(Me.V_Euro)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(168, 36, 120, 20)
        Me.Controls.Add(Me.Iddate)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(296, 36, 200, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(662, 36, 200, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.ComboSedeAmm1.Name = "ComboSedeAmm1"
        Me.ComboSedeAmm1.SetBounds(10, 63, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm1)
        Me.DcProgetto1.Name = "DcProgetto1"
        Me.DcProgetto1.SetBounds(376, 63, 200, 21)
        Me.Controls.Add(Me.DcProgetto1)
        Me.DC_Valuta.Name = "DC_Valuta"
        Me.DC_Valuta.SetBounds(742, 63, 200, 21)
        Me.Controls.Add(Me.DC_Valuta)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(168, 90, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.SetBounds(376, 90, 120, 20)
        Me.Controls.Add(Me.Numerotransazione_C)
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.SetBounds(662, 90, 120, 20)
        Me.Controls.Add(Me.Numerotransazione_S)
        Me.ComboSede1.Name = "ComboSede1"
        Me.ComboSede1.SetBounds(168, 117, 200, 21)
        Me.Controls.Add(Me.ComboSede1)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(376, 117, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(534, 117, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(218, 63, 150, 20)
        Me.Controls.Add(Me.Label24)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(692, 117, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label16.Name = "Label16"
        Me.Label16.SetBounds(504, 36, 150, 20)
        Me.Controls.Add(Me.Label16)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(10, 117, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(10, 153, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label25.Name = "Label25"
        Me.Label25.SetBounds(168, 153, 150, 20)
        Me.Controls.Add(Me.Label25)
        Me.Label27.Name = "Label27"
        Me.Label27.SetBounds(326, 153, 150, 20)
        Me.Controls.Add(Me.Label27)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(484, 153, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(642, 153, 150, 20)
        Me.Controls.Add(Me.Label31)
        Me.Label28.Name = "Label28"
        Me.Label28.SetBounds(800, 153, 150, 20)
        Me.Controls.Add(Me.Label28)
        Me.Label33.Name = "Label33"
        Me.Label33.SetBounds(10, 179, 150, 20)
        Me.Controls.Add(Me.Label33)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(168, 179, 150, 20)
        Me.Controls.Add(Me.Label32)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(584, 63, 150, 20)
        Me.Controls.Add(Me.Label30)
        Me.Label29.Name = "Label29"
        Me.Label29.SetBounds(504, 90, 150, 20)
        Me.Controls.Add(Me.Label29)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(484, 10, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(198, 10, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(326, 179, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(10, 241, 150, 20)
        Me.Controls.Add(Me.Label5)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(484, 179, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(10, 36, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(642, 179, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(10, 90, 150, 20)
        Me.Controls.Add(Me.Label22)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(800, 179, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(218, 267, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(10, 205, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Option15.Name = "Option15"
        Me.Option15.SetBounds(168, 205, 180, 20)
        Me.Option15.Text = "Option15"
        Me.Controls.Add(Me.Option15)
        Me.Option14.Name = "Option14"
        Me.Option14.SetBounds(356, 205, 180, 20)
        Me.Option14.Text = "Option14"
        Me.Controls.Add(Me.Option14)
        Me.Option13.Name = "Option13"
        Me.Option13.SetBounds(544, 205, 180, 20)
        Me.Option13.Text = "Option13"
        Me.Controls.Add(Me.Option13)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(168, 241, 120, 20)
        Me.Controls.Add(Me.Descrizione)
        Me.Option10.Name = "Option10"
        Me.Option10.SetBounds(296, 241, 180, 20)
        Me.Option10.Text = "Option10"
        Me.Controls.Add(Me.Option10)
        Me.Option11.Name = "Option11"
        Me.Option11.SetBounds(484, 241, 180, 20)
        Me.Option11.Text = "Option11"
        Me.Controls.Add(Me.Option11)
        Me.Option12.Name = "Option12"
        Me.Option12.SetBounds(672, 241, 180, 20)
        Me.Option12.Text = "Option12"
        Me.Controls.Add(Me.Option12)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.SetBounds(10, 267, 200, 21)
        Me.Controls.Add(Me.DataCombo4)
        Me.DcCredito.Name = "DcCredito"
        Me.DcCredito.SetBounds(376, 267, 200, 21)
        Me.Controls.Add(Me.DcCredito)
        Me.DcCTransitorio.Name = "DcCTransitorio"
        Me.DcCTransitorio.SetBounds(584, 267, 200, 21)
        Me.Controls.Add(Me.DcCTransitorio)
        Me.DCDebito.Name = "DCDebito"
        Me.DCDebito.SetBounds(10, 294, 200, 21)
        Me.Controls.Add(Me.DCDebito)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(218, 294, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.ClientSize = New System.Drawing.Size(965, 330)
        Me.Name = "I_GiroConto"
        Me.Text = "I_GiroConto"
        Me.ResumeLayout(False)
    End Sub
End Class
