' Declares a Windows Forms form, its designer-managed controls and a set of private date and
' numeric fields, with Option Strict Off permitting implicit narrowing conversions and late
' binding throughout the class. Construction runs InitializeComponent, and Dispose releases the
' component container before the base form cleans up.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraBilancio
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' InitializeComponent must run before any code reads the control fields, because they stay
	''' Nothing until it assigns them.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call, so managed components are released
		' only then, while MyBase.Dispose runs in both cases.
		If Disposing Then
			' The container can be Nothing when no component needed it, so this check avoids a
			' NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets Handles clauses bind event handlers to these controls, and assigning a new
	''' control to a field moves those handlers onto it.
	''' </summary>
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents DataDefinitiva As System.Windows.Forms.TextBox
	Public WithEvents DataInizioPeriodo As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
	Public WithEvents PassiText2 As System.Windows.Forms.TextBox
	Public WithEvents PassiText1 As System.Windows.Forms.TextBox
	Public WithEvents Command14 As System.Windows.Forms.Button
	Public WithEvents Button15 As System.Windows.Forms.Button
	Public WithEvents Button17 As System.Windows.Forms.Button
	Public WithEvents Button14 As System.Windows.Forms.Button
	Public WithEvents Button16 As System.Windows.Forms.Button
	Public WithEvents Contatore As System.Windows.Forms.TextBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command15 As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents Command16 As System.Windows.Forms.Button
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command17 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Label21 As System.Windows.Forms.Label

#End Region 

	''' <summary>
	''' Until assigned, a Date field holds Date.MinValue (midnight, 1 January of year 1).
	''' </summary>
	Dim DataComodo As Date
    ''' <summary>
    ''' Unassigned Double fields start at 0, so anything that divides by them before assignment gets
    ''' Infinity or NaN rather than an exception.
    ''' </summary>
    Dim Passi As Double
	Dim Passo_attuale As Double
    Dim Passi1 As Double
	Dim Passo_attuale1 As Double
    Dim Passi2 As Double
	Dim Passo_attuale2 As Double
	
    ''' <summary>
    ''' Like DataComodo, these hold Date.MinValue until assigned, so code comparing them must allow
    ''' for that value.
    ''' </summary>
    Dim DateStart As Date
    Dim DateEnd As Date
    Dim NrInizio As Double
    Dim NrInizioC As Double
    Dim NrFine As Double
	
	
End Class
