' Declares a Windows Forms dialog: its controls (check box, radio buttons, text boxes, combo
' boxes, labels, a group box and a tooltip) and a set of private fields paired into Debito and
' Credito sides plus a shared appoggio, valuta and date value. The constructor builds the controls
' and Dispose releases them. The fields carry state between the form's methods for as long as the
' form lives. With Option Strict Off, implicit narrowing conversions and late binding compile
' here, so a type mismatch shows up only at run time.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_GiroContoCorr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Controls are created by InitializeComponent, so any code that touches them must run after
	''' this call.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only when Dispose is called from code. On the finalizer path managed
		' objects may already be gone, so they are left alone.
		If Disposing Then
			' The container stays Nothing when no component was registered in it, so it is checked
			' before use.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs on both paths so the base form always releases its window handle and child
		' controls.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets methods attach to these controls through Handles clauses. Assigning a new
	''' control to a field moves those handlers to the new control.
	''' </summary>
	Public WithEvents Check3 As System.Windows.Forms.CheckBox
	Public WithEvents Option15 As System.Windows.Forms.RadioButton
	Public WithEvents Option14 As System.Windows.Forms.RadioButton
	Public WithEvents Option13 As System.Windows.Forms.RadioButton
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
	Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
	Public WithEvents V_Valuta As System.Windows.Forms.TextBox
	Public WithEvents V_Euro As System.Windows.Forms.TextBox
	Public WithEvents Iddate As System.Windows.Forms.TextBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm1 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox
	Public WithEvents DcCredito As System.Windows.Forms.ComboBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	Public WithEvents DC_Valuta As System.Windows.Forms.ComboBox
	Public WithEvents DcCTransitorio As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents DCDebito As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label29 As System.Windows.Forms.Label
	Public WithEvents Label28 As System.Windows.Forms.Label
	Public WithEvents Label32 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
#End Region
	''' <summary>
	''' Until set, these Double fields hold 0, the string fields hold Nothing rather than an empty
	''' string, and the Boolean holds False.
	''' </summary>
	Dim C_ContoDebito As Double
	Dim C_progetto_Debito As Double
	Dim C_ContoAppoggio As Double
	Dim C_Valuta As Double
	Dim N_BadgeCredito As String
	Dim N_BadgeDebito As String
	''' <summary>
	''' A form-level variable, so every method that uses i shares and overwrites the same value.
	''' </summary>
	Dim i As Double
	Dim C_SedeCompetenzaDebito As Double
	Dim valida As Boolean
	Dim C_SedeAmmDebito As Double
	Dim C_SedeAmmCredito As Double
	''' <summary>
	''' Until assigned it holds DateTime.MinValue, not the current date.
	''' </summary>
	Dim DComodo As DateTime
	
	Dim C_progetto_Credito As Double
	
	Dim C_SedeCompetenzaCredito As Double
	Dim C_ContoCredito As Double
	Dim C_ContattoCredito As Double
	Dim C_ContattoDebito As Double
	
End Class
