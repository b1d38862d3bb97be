' Declares the designer half of a Windows Forms form: public event-bound text boxes and combo
' boxes for amounts, charges and an exchange rate, plus private numeric, decimal and date fields
' and one SqlCommand kept for the form's lifetime. The constructor builds the controls through
' InitializeComponent, and Dispose frees the components container before the base form cleans up.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransfersProjToOngCor
	Inherits System.Windows.Forms.Form

	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer

	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets handlers declared with Handles receive this control's events.
	''' </summary>
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Bankcharges As System.Windows.Forms.TextBox
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
	Public WithEvents received As System.Windows.Forms.TextBox
	Public WithEvents DiffCambioCambiati As System.Windows.Forms.TextBox
	Public WithEvents CambiatiInforEuro As System.Windows.Forms.TextBox
	Public WithEvents Combo51 As System.Windows.Forms.ComboBox
	Public WithEvents ExchangeRate_C As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox

	Dim C_idconto1 As Double
	''' <summary>
	''' Created once with the form, so every method using it shares its text, parameters and
	''' connection between calls.
	''' </summary>
	Dim Command02 As New SqlCommand
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	Dim Sede_PassaggioT As Double
	Dim StringaExportDataGrid2 As String
	
	Dim C_idconto2 As Double
	Dim C_idconto3 As Double
	Dim C_Progetto As Double
	Dim importoSalvato As Double
	Dim C_ContoDiffC As Double
	Dim C_ProgettoRendiconto As Double
	Dim C_contobanca As Double
	Dim C_ValutaC As Double
	Dim i As Integer
	Dim C_SedeC As Double
	Dim valida As Boolean
	''' <summary>
	''' Decimal, unlike the Double fields around it, so amounts stay exact in base 10.
	''' </summary>
	Dim C_Transferred As Decimal
	Dim C_received As Decimal
	Dim ValoreBanca As Decimal
	Dim C_bank As Decimal
	Dim C_SedeAmm As Double
	Dim C_SedeAmm1 As Double
	Dim Importo_cambiato As Double
	Dim Euro_Cambiato As Double
	Dim Parziale_cambiato As Double
	Dim Parziale_Euro_Cambiato As Double
	Dim rapporto As Double
	Dim Parziale As Double
	Dim salvataggio_pn As Boolean
	Dim IdCassa As Double
	Dim IdBanca As Double
	Dim DComodo As Date
	Dim C_progetto_C As Double
	Dim C_progetto_Crendiconto_C As Double
	Dim C_SedeCompetenza_C As Double
	Dim C_ContoBanca_C As Double
	Dim C_ContoSpese_C As Double
	Dim CC_Cassaloco_C As Double
	Dim CC_Bancaloco_C As Double
	Dim C_ContoCassaloco_C As Double
	Dim xRate_C As Decimal
	Dim C_ValutaSC As Double
	Dim C_Contatto As Double
	Dim C_SedeOrigine As Double
	Dim C_SedeDestino As Double
	
	''' <summary>
	''' The ampersand makes A the label's mnemonic character.
	''' </summary>
	Dim WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
	End Sub

	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Components are released only on explicit disposal, not during finalization.
		If Disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
End Class
