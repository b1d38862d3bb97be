' Declares a Windows Forms dialog: its input controls, plus a block of per-instance numeric, date
' and flag fields held as working state for the form. The constructor runs InitializeComponent so
' the controls exist before any handler touches them. Dispose releases the component container
' before handing off to the base form. Class-level Dim fields are private to each form instance
' and start at zero, False or the default Date.
Imports System.Data.OleDb
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses; since the class
    ''' itself is Friend, Public and Friend controls alike are reachable only inside the assembly.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Combo7 As System.Windows.Forms.ComboBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents Lifo As System.Windows.Forms.TextBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents AmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumeroTransazioneGcS As System.Windows.Forms.TextBox
    Friend WithEvents NumeroTransazioneGcC As System.Windows.Forms.TextBox
    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
#End Region

    Dim Id_conto As Double
    Dim C_idconto1 As Double
    Dim C_idconto2 As Double
    Dim C_idconto3 As Double
    Dim C_Progetto As Double
    Dim C_ContoDiffC As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_ContoTransitorio As Double
    Dim C_idgruppo1 As Double
    Dim C_idgruppo2 As Double
    Dim C_idgruppo3 As Double
    Dim C_ContoTransfers As Double
    Dim C_contobanca As Double
    Dim C_ValutaC As Double
    Dim i As Double
    Dim C_SedeC As Double

    Dim C_ContoSpese As Double

    Dim valida As Boolean
    ''' <summary>
    ''' These amounts are Decimal, which keeps base-10 values exact, while most neighbouring fields
    ''' are Double and carry binary rounding when mixed with them.
    ''' </summary>
    Dim C_Transferred As Decimal
    Dim C_received As Decimal
    Dim ValoreBanca As Decimal
    Dim C_bank As Decimal
    Dim C_SedeAmm As Double
    Dim C_SedeAmm1 As Double

    Dim Sede_PassaggioT As Double
    Dim Importo_cambiato As Double
    Dim Euro_Cambiato As Double
    Dim Parziale_cambiato As Double
    Dim Parziale_Euro_Cambiato As Double
    Dim rapporto As Double
    Dim Parziale As Double
    Dim salvataggio_pn As Boolean
    ''' <summary>
    ''' In VB.NET the As clause covers every name in the list, so IdCassa and IdBanca are both
    ''' Double.
    ''' </summary>
    Dim IdCassa, IdBanca As Double
    Dim DComodo As Date
    Dim Id_Conto_C As Double
    Dim C_progetto_C As Double
    Dim C_progetto_Crendiconto_C As Double
    Dim C_idgruppo1_C As Double
    Dim C_idgruppo2_C As Double
    Dim C_idgruppo3_C As Double

    Dim C_SedeCompetenza_C As Double
    Dim C_ContoTransfers_C As Double

    Dim C_ContoBanca_C As Double
    Dim C_ContoSpese_C As Double

    Dim CC_Cassaloco_C As Double
    Dim CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_ValutaSC As Double
    Dim C_Contatto As Double

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only for an explicit Dispose call; when called from the finalizer,
		' managed objects such as components must not be touched.
		If Disposing Then
			' components stays Nothing when no container-based component was created, so this
			' check avoids a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs in both cases, so the form's own resources are always released.
		MyBase.Dispose(Disposing)
	End Sub

End Class
