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

    ' InitializeComponent: the controls its code uses; those TransfersHQCompensazioni also has are laid out as there, the others below.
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
        Me.IdDataBilancio.SetBounds(10, 568, 120, 20)
        Me.Controls.Add(Me.IdDataBilancio)
        Me.Iddate.Name = "Iddate"
        Me.Iddate.SetBounds(57, 46, 73, 20)
        Me.Controls.Add(Me.Iddate)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.SetBounds(57, 120, 217, 21)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.SetBounds(57, 79, 217, 21)
        Me.Controls.Add(Me.ComboSede)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.SetBounds(321, 46, 401, 21)
        Me.Controls.Add(Me.DcProgetto)
        Me.Label24.Name = "Label24"
        Me.Label24.SetBounds(12, 407, 113, 15)
        Me.Controls.Add(Me.Label24)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(343, 8, 89, 37)
        Me.Frame5.Controls.Add(Me.Label9)
        Me.Label22.Name = "Label22"
        Me.Label22.SetBounds(1, 82, 57, 15)
        Me.Controls.Add(Me.Label22)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(254, 49, 66, 15)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(1, 49, 57, 15)
        Me.Controls.Add(Me.Label1)
        Me.CambiatiInforEuro.Name = "CambiatiInforEuro"
        Me.CambiatiInforEuro.SetBounds(230, 353, 89, 20)
        Me.Controls.Add(Me.CambiatiInforEuro)
        Me.DiffCambioCambiati.Name = "DiffCambioCambiati"
        Me.DiffCambioCambiati.SetBounds(319, 353, 89, 20)
        Me.Controls.Add(Me.DiffCambioCambiati)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(231, 48, 17, 17)
        Me.Check1.Text = "Check1"
        Me.Controls.Add(Me.Check1)
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.SetBounds(170, 48, 89, 20)
        Me.Frame5.Controls.Add(Me.NetTransferred)
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.SetBounds(408, 353, 97, 20)
        Me.Controls.Add(Me.Bankcharges)
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.SetBounds(133, 353, 97, 20)
        Me.Controls.Add(Me.grossbirr)
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.SetBounds(262, 48, 81, 20)
        Me.Frame5.Controls.Add(Me.ExchangeRate)
        Me.received.Name = "received"
        Me.received.SetBounds(505, 353, 97, 20)
        Me.Controls.Add(Me.received)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.SetBounds(346, 568, 200, 21)
        Me.Controls.Add(Me.DataCombo3)
        Me.Label31.Name = "Label31"
        Me.Label31.SetBounds(319, 333, 89, 17)
        Me.Controls.Add(Me.Label31)
        Me.Label32.Name = "Label32"
        Me.Label32.SetBounds(238, 333, 81, 17)
        Me.Controls.Add(Me.Label32)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(12, 298, 113, 15)
        Me.Controls.Add(Me.Label3)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(133, 49, 95, 15)
        Me.Controls.Add(Me.Label7)
        Me.Label19.Name = "Label19"
        Me.Label19.SetBounds(602, 333, 89, 17)
        Me.Controls.Add(Me.Label19)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(170, 8, 89, 37)
        Me.Frame5.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(73, 8, 97, 37)
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(8, 28, 68, 17)
        Me.Frame5.Controls.Add(Me.Label4)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(408, 333, 97, 17)
        Me.Controls.Add(Me.Label18)
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.SetBounds(554, 568, 120, 20)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(578, 493, 137, 57)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(1, 123, 57, 15)
        Me.Controls.Add(Me.Label10)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(356, 298, 57, 15)
        Me.Controls.Add(Me.Label11)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-64, 0, 853, 30)
        Me.Controls.Add(Me.Label21)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(0, 2, 41, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Check3.Name = "Check3"
        Me.Check3.SetBounds(682, 568, 180, 20)
        Me.Check3.Text = "Check3"
        Me.Controls.Add(Me.Check3)
        Me.V_sede.Name = "V_sede"
        Me.V_sede.SetBounds(870, 568, 120, 20)
        Me.Controls.Add(Me.V_sede)
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.SetBounds(10, 634, 120, 20)
        Me.Controls.Add(Me.v_progetto)
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.SetBounds(138, 634, 120, 20)
        Me.Controls.Add(Me.v_Valuta)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(434, 493, 137, 57)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(266, 634, 120, 30)
        Me.Controls.Add(Me.Command2)
        Me.Description.Name = "Description"
        Me.Description.SetBounds(394, 634, 120, 20)
        Me.Controls.Add(Me.Description)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.SetBounds(90, 209, 486, 21)
        Me.Controls.Add(Me.Combo7)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.SetBounds(411, 182, 312, 21)
        Me.Combo4.Visible = False
        Me.Controls.Add(Me.Combo4)
        Me.DCDestin.Name = "DCDestin"
        Me.DCDestin.SetBounds(522, 634, 200, 21)
        Me.Controls.Add(Me.DCDestin)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.SetBounds(90, 157, 632, 21)
        Me.Controls.Add(Me.DCBanca1)
        Me.DcDCambio.Name = "DcDCambio"
        Me.DcDCambio.SetBounds(132, 428, 369, 21)
        Me.Controls.Add(Me.DcDCambio)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.SetBounds(132, 404, 369, 21)
        Me.Controls.Add(Me.DcSpese)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(2, 185, 88, 15)
        Me.Controls.Add(Me.Label5)
        Me.Label30.Name = "Label30"
        Me.Label30.SetBounds(12, 431, 113, 15)
        Me.Controls.Add(Me.Label30)
        Me.Label14.Name = "Label14"
        Me.Label14.SetBounds(2, 160, 88, 15)
        Me.Controls.Add(Me.Label14)
        Me.Label20.Name = "Label20"
        Me.Label20.SetBounds(133, 333, 97, 17)
        Me.Controls.Add(Me.Label20)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(262, 8, 81, 37)
        Me.Frame5.Controls.Add(Me.Label12)
        Me.Label13.Name = "Label13"
        Me.Label13.SetBounds(2, 212, 88, 15)
        Me.Controls.Add(Me.Label13)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.SetBounds(138, 568, 200, 60)
        Me.Frame2.Text = "Frame2"
        Me.Controls.Add(Me.Frame2)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.SetBounds(2, 477, 721, 81)
        Me.Frame4.Text = "Frame4"
        Me.Controls.Add(Me.Frame4)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.SetBounds(282, 71, 440, 80)
        Me.Frame5.Text = "Frame5"
        Me.Controls.Add(Me.Frame5)
        Me.ClientSize = New System.Drawing.Size(1005, 679)
        Me.Name = "Transferhq_IE"
        Me.Text = "Transferhq_IE"
        Me.ResumeLayout(False)
    End Sub
End Class
