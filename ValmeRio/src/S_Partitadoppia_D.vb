' Declares the controls and a few private working fields for one Windows Forms dialog, as one part
' of a partial form class. The constructor runs the base Form constructor and then
' InitializeComponent, and Dispose releases the component container before handing off to the base
' form. Option Strict Off lets code in this class use implicit narrowing conversions and late
' binding without compile errors.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class S_Partitadoppia_D
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form constructor runs first, so the form object exists before
		' InitializeComponent works on it.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call, so managed objects such as the
		' components container are left alone during finalization.
		If Disposing Then
			' The container can still be Nothing, and this check keeps Dispose from raising a
			' NullReferenceException in that case.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths, so the form's own resources are released whether or
		' not the container existed.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Unlike the fields below, ToolTip1 has no WithEvents, so no Handles clause can attach to its
	''' events.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets methods in the class handle these controls' events through Handles clauses,
	''' and Public lets other code reach the controls directly through a form instance.
	''' </summary>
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
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Nr_record As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents accountE As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents Conto_Addebitato As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents account As System.Windows.Forms.TextBox
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents BadgeAddebitato As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
#End Region
	
	''' <summary>
	''' Dim at class level makes these fields Private, and each form instance keeps its own copies.
	''' </summary>
	Dim C_Contatto As Double
	Dim C_Valuta As Double
	Dim C_Conto As Double
	Dim C_IdGruppo_1 As String
	Dim C_descrizione As String
	Dim Stringa As String
    Dim tblinput4 As String
	''' <summary>
	''' Numeric fields start at 0 until they are assigned.
	''' </summary>
	Dim Tuttibi_1 As Double
	Dim C_Idmacro As Double
	''' <summary>
	''' A Boolean field starts as False.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' A String field starts as Nothing rather than an empty string, so code reading it before
	''' assignment must allow for that.
	''' </summary>
	Dim Val_Data As String
	
End Class
