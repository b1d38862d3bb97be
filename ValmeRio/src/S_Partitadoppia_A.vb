' Declares the controls of a Windows Forms form plus private state fields, in a designer-generated
' partial class. The constructor builds the controls through InitializeComponent, and Dispose
' releases the designer's component container before handing off to the base Form.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class S_Partitadoppia_A
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' InitializeComponent must run before any control field is touched, since until then every
	''' WithEvents field is Nothing.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True on an explicit Dispose call and False on finalization, so managed
		' components are released only in the first case.
		If Disposing Then
			' The container stays Nothing when the designer created no container-owned components,
			' such as ToolTip1.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs whether or not Disposing is True, so base cleanup is never skipped.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets Handles clauses in the class bind to these controls' events, and Public
	''' exposes them to other code.
	''' </summary>
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents SedeAmm As System.Windows.Forms.TextBox
	Public WithEvents CodiceValuta As System.Windows.Forms.TextBox
	Public WithEvents passaggio As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Saldo1 As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents Data_report As System.Windows.Forms.TextBox
	Public WithEvents Nr_record As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	''' <summary>
	''' Friend restricts Frame2 and Command4 to this assembly, unlike the Public controls above.
	''' </summary>
	Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents Command4 As System.Windows.Forms.Button
#End Region
	''' <summary>
	''' Until assigned, these Double fields start at 0, the String fields at Nothing and valida at
	''' False.
	''' </summary>
	Private C_Valuta As Double
	Private C_Conto As Double
	Private C_Contatto As Double
	Private C_IdGruppo_1 As String ' variabile x memorizzare il raggruppamento righe 1 a 1
	Private Stringa As String
	Private C_descrizione As String
	Private tblinput4 As String
	Private Tuttibi_1 As Double
	Private C_Idmacro As Double
	Private valida As Boolean
	Private Val_Data As String
End Class
