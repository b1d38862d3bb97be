' Declares a Windows Form's controls, file dialogs and per-instance working fields for dates,
' codes and range bounds. The constructor builds the controls through InitializeComponent. Dispose
' releases the components container before the base form cleans up.
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form is constructed first, so InitializeComponent adds its controls to a fully
		' initialized form.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The components container is released only on an explicit Dispose call, not when
		' Disposing is False on the finalizer path.
		If Disposing Then
			' components stays Nothing when no container-backed component was created, so it is
			' checked before use.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form's cleanup runs in both cases, after the container has been released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents txtFileOrigine As System.Windows.Forms.TextBox
	''' <summary>
	''' These dialog fields are not declared WithEvents, so no Handles clause can bind to their
	''' events.
	''' </summary>
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents DataInizio1 As System.Windows.Forms.TextBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio0 As System.Windows.Forms.TextBox
	Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents _SSTab1_ImageList As System.Windows.Forms.ImageList
#End Region
	''' <summary>
	''' These form-level fields keep their values between handlers for the life of the instance.
	''' Date fields start at Date.MinValue and numeric fields at zero until assigned.
	''' </summary>
	Dim Risposta As String
	Dim DateStart As Date
	Dim DataComodo As Date
	Dim DateEnd As Date
	Dim C_TipoAnagrafe As Double
	
	Dim C_Progetto As Double
	Dim C_Valuta As Double
	Dim NomeFile As String
    Dim Nr As Integer
    Dim FoglioNr As Integer
	Dim StringaUtile As String
    Dim MastroIn As String
    Dim MastroFin As String
    Dim MastroInNext As String
    Dim MastroEnd As String
    Dim BadgeEnd As String
    Dim BadgeIn As String
    Dim BadgeFin As String
    Dim BadgeInNext As String
    End Class
