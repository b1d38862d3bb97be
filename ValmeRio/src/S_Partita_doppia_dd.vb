' A Windows Forms dialog that declares its controls as WithEvents fields so event handlers can
' bind to them with Handles clauses, and keeps a few private values beside them; the constructor
' builds the controls and Dispose releases the component container before the base form's cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class S_Partita_doppia_dd
	Inherits System.Windows.Forms.Form

	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Declared without WithEvents, so none of its events can be bound through a Handles clause.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents SedeAmm As System.Windows.Forms.TextBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents passaggio As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Saldo1 As System.Windows.Forms.TextBox
	Public WithEvents S_budget As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	''' <summary>
	''' These three are Friend rather than Public, so only code in the same assembly can reach them.
	''' </summary>
	Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents Conto_Addebitato As System.Windows.Forms.TextBox
	Friend WithEvents Command4 As System.Windows.Forms.Button

	''' <summary>
	''' In VB.NET one As clause types every name in the list, so all three are Double.
	''' </summary>
	Dim C_Contatto, C_Valuta, C_Conto As Double
	''' <summary>
	''' All three names here are String.
	''' </summary>
	Dim C_IdGruppo_1, C_descrizione, Stringa As String
	Dim tblinput4 As String
	Dim Tuttibi_1 As Double
	Dim C_Idmacro As Double
	Dim valida As Boolean

	Dim Val_Data As String

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
	End Sub

	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose call, not from the finalizer
		' path.
		If Disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		' Runs whatever Disposing is, so the form's own cleanup always happens.
		MyBase.Dispose(Disposing)
	End Sub
End Class
