<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Transferhq_IE
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Check3 As System.Windows.Forms.CheckBox
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents Combo7 As System.Windows.Forms.TextBox
	Public WithEvents Combo4 As System.Windows.Forms.TextBox
	Public WithEvents DCDestin As System.Windows.Forms.ComboBox
	Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
	Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
	Public WithEvents DcSpese As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
#End Region
	Private Inserimento As Boolean
	Private Errore As Boolean
	Private CassaLoco As String
	Private Cassa As String
	Private Banca As String
	Private BancaLoco As String
	Private C_progetto_C As Double
	Private Id_Conto_C As Double
	Private C_progetto_Crendiconto_C As Double
	Private C_SedeC As Double
	Private C_ContoTransfers_C As Double
	Private C_ContoBanca_C As Double
	Private C_ContoSpese_C As Double
	Private CC_Cassaloco_C As Double
	Private CC_Bancaloco_C As Double
	Private NumeroTransazioneDC As Double
	Private xRate_C As Decimal
	Private C_ContoDiffC As Double
	Private C_Valuta_2_C As Double
	Private C_SedeAmm As Double
	Private Sede_PassaggioT As Double
	Private valida As Boolean
	Private Val_Data As String
	Private C_Contatto As Double
	Private C_Transferred As Decimal
	Private C_received As Decimal
	Private C_bank As Decimal
	Private ValoreBanca As Decimal
	Private C_SedeOrigine As Double
	Private C_SedeDestino As Double
	Private Valore As String

    ' InitializeComponent: the controls its code uses, laid out in rows.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.IdDataBilancio = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.CambiatiInforEuro = New System.Windows.Forms.TextBox()
        Me.DiffCambioCambiati = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.received = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Combo7 = New System.Windows.Forms.TextBox()
        Me.Combo4 = New System.Windows.Forms.TextBox()
        Me.DCDestin = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.DcDCambio = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        Me.IdDataBilancio.Name = "IdDataBilancio"
        Me.IdDataBilancio.SetBounds(168, 10, 120, 20)
        Me.Controls.Add(Me.IdDataBilancio)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(454, 10, 120, 20)
        Me.Controls.Add(Me.Iddate)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(740, 10, 200, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(168, 37, 200, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(534, 37, 200, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(10, 37, 150, 20)
        Me.Controls.Add(Me.Label24)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(10, 10, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(582, 10, 150, 20)
        Me.Controls.Add(Me.Label22)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(376, 37, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(296, 10, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.CambiatiInforEuro.Name = "CambiatiInforEuro"
        Me.CambiatiInforEuro.SetBounds(742, 37, 120, 20)
        Me.Controls.Add(Me.CambiatiInforEuro)
        Me.DiffCambioCambiati.Name = "DiffCambioCambiati"
        Me.DiffCambioCambiati.SetBounds(168, 64, 120, 20)
        Me.Controls.Add(Me.DiffCambioCambiati)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(296, 64, 180, 20)
        Me.Check1.Text = "Check1"
        Me.Controls.Add(Me.Check1)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(484, 64, 120, 20)
        Me.Controls.Add(Me.NetTransferred)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(770, 64, 120, 20)
        Me.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(10, 90, 120, 20)
        Me.Controls.Add(Me.grossbirr)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(296, 90, 120, 20)
        Me.Controls.Add(Me.ExchangeRate)
        Me.received.Name = "received"
        Me.received.SetBounds(582, 90, 120, 20)
        Me.Controls.Add(Me.received)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.SetBounds(710, 90, 200, 21)
        Me.Controls.Add(Me.DataCombo3)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(138, 90, 150, 20)
        Me.Controls.Add(Me.Label31)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(10, 117, 150, 20)
        Me.Controls.Add(Me.Label32)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(168, 117, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(326, 117, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(484, 117, 150, 20)
        Me.Controls.Add(Me.Label19)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(424, 90, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(612, 64, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(642, 117, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(800, 117, 150, 20)
        Me.Controls.Add(Me.Label18)
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.SetBounds(10, 143, 120, 20)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(138, 143, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(10, 64, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(296, 143, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(138, 179, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(454, 143, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(662, 143, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.V_sede.Name = "V_sede"
        Me.V_sede.SetBounds(850, 143, 120, 20)
        Me.Controls.Add(Me.V_sede)
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.SetBounds(10, 179, 120, 20)
        Me.Controls.Add(Me.v_progetto)
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.SetBounds(296, 179, 120, 20)
        Me.Controls.Add(Me.v_Valuta)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(424, 179, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(582, 179, 150, 30)
        Me.Controls.Add(Me.Command2)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(168, 215, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.SetBounds(296, 215, 120, 20)
        Me.Controls.Add(Me.Combo7)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.SetBounds(424, 215, 120, 20)
        Me.Controls.Add(Me.Combo4)
        Me.DCDestin.Name = "DCDestin"
        Me.DCDestin.SetBounds(710, 215, 200, 21)
        Me.Controls.Add(Me.DCDestin)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(168, 242, 200, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.DcDCambio.Name = "DcDCambio"
        Me.DcDCambio.SetBounds(534, 242, 200, 21)
        Me.Controls.Add(Me.DcDCambio)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(168, 269, 200, 21)
        Me.Controls.Add(Me.DcSpese)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(10, 215, 150, 20)
        Me.Controls.Add(Me.Label5)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(376, 242, 150, 20)
        Me.Controls.Add(Me.Label30)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(376, 269, 150, 20)
        Me.Controls.Add(Me.Label14)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(10, 242, 150, 20)
        Me.Controls.Add(Me.Label20)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(10, 269, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(552, 215, 150, 20)
        Me.Controls.Add(Me.Label13)
        Me.ClientSize = New System.Drawing.Size(985, 305)
        Me.Name = "Transferhq_IE"
        Me.Text = "Transferhq_IE"
        Me.ResumeLayout(False)
    End Sub
End Class
