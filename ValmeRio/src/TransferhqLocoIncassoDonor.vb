' Holds the control declarations, form-level state and setup for a Windows Forms dialog. The
' constructor calls InitializeComponent before the form is used, and Dispose releases the designer
' component container before handing off to the base form. With Option Strict Off, implicit
' narrowing conversions and late binding compile without error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class TransferhqLocoIncassoDonor
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents NumerotransazioneIncasso As System.Windows.Forms.TextBox
	Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents Combo7 As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents Iddate As System.Windows.Forms.TextBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
#End Region

	''' <summary>
	''' In VB.NET the single As Double applies to both names, so C_Progetto and Id_conto are both
	''' Double and both start at 0.
	''' </summary>
	Dim C_Progetto, Id_conto As Double
	Dim C_ProgettoRendiconto As Double
	Dim C_sede_1 As Double
	Dim C_SedeCompetenza As Double
	Dim Cassa As Double
	Dim Banca As Double
	Dim CassaLoco As Double
	Dim BancaLoco As Double
	Dim C_ContoTransfers As Double
	Dim C_ContoInvio As Double
	Dim C_Contatto As Double
	Dim C_contobanca As Double
	Dim C_Valuta_2 As Double
	''' <summary>
	''' Starts as False until code in the class sets it.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' Starts as Nothing, not an empty string, until assigned.
	''' </summary>
	Dim Val_Data As String
	''' <summary>
	''' Decimal starts at 0, so any division by xRate before it is assigned would raise
	''' DivideByZeroException.
	''' </summary>
	Dim xRate As Decimal
	Dim C_SedeAmm As Double

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose call, not when Disposing is
		' False.
		If Disposing Then
			' components stays Nothing if the designer never created the container, so the check
			' avoids a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs on every path, so the base Form still releases its own resources when Disposing is
		' False.
		MyBase.Dispose(Disposing)
	End Sub

End Class
