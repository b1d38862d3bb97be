' Declares a Windows Form with its controls and the private values it keeps while open. The
' constructor builds the controls through InitializeComponent, and Dispose releases the component
' container before handing off to the base form. With Option Strict Off, late binding and implicit
' narrowing conversions are allowed throughout the class.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class TransfersAcquistoValutaCorr
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose or Close. When it is False, managed
        ' components are left alone and only the base cleanup runs.
        If Disposing Then
            ' The container can be Nothing when the form holds no components that need one, so it
            ' is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        ' The base call runs whether or not Disposing is set, so the form's own resources are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new control to a field
    ''' moves its handlers to the new instance.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents NettoCambiato As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents AmountInEuro As System.Windows.Forms.TextBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents DcSpese As System.Windows.Forms.ComboBox
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
#End Region
	
	''' <summary>
	''' These Double fields start at 0 until code assigns them, so 0 also means the value has not
	''' been set.
	''' </summary>
	Private C_ProgettoRendiconto As Double
	Private C_ContoDebito As Double
	Private C_ValutaCredito As Double
	Private C_sede_1 As Double
	''' <summary>
	''' Dim at class level declares a Private field, like the Private fields around it.
	''' </summary>
	Dim i As Double
	Private C_SedeC As Double
	Private C_ContoSpese As Double
	
	Dim valida As Boolean
	Dim C_SedeAmm As Double
	
	Dim Importo_cambiato As Double
	''' <summary>
	''' A Date field defaults to #1/1/0001# until it is assigned.
	''' </summary>
	Dim DComodo As Date
	Dim C_ContoCredito As Double
	Dim C_Contatto As Double
End Class
