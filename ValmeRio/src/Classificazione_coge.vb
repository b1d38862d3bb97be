' Declares the designer-side part of a Windows Forms form: its constructor, its Dispose override,
' its control fields and the private fields the form's code shares. The constructor builds the
' controls through InitializeComponent. Dispose releases the designer's component container before
' handing off to the base form. The private fields hold string codes, numeric counters, one
' reusable SQL command and a status label.
Option Strict Off
Option Explicit On
imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Classificazione_coge
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Until InitializeComponent runs, every control field here stays Nothing, so nothing may touch
	''' the controls before this call.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Components are released only on an explicit Dispose, not from finalization, and only if
		' the designer created a container.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed on both paths, so its own resources are freed even when
		' components is Nothing.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Budgetitem As System.Windows.Forms.TextBox
    Public WithEvents Number1 As System.Windows.Forms.TextBox
    Public WithEvents Number As System.Windows.Forms.TextBox
    Public WithEvents Category As System.Windows.Forms.TextBox
    Public WithEvents Dettagli As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcCee As System.Windows.Forms.ComboBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DCQuadroBil As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Unlike the controls, this table is created by its initializer, which runs before
    ''' InitializeComponent, so it is never Nothing.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
#End Region
    Dim C_Mas As String
    Dim C_Con As String
    Dim C_SubC As String
    Dim C_Cee As String
    ''' <summary>
    ''' A single command object is created per form instance, and all code that uses it shares it.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand

    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Dim StringaExportDataGrid1 As String

    Dim IDsottogruppo As String

    Dim IdGruppo As String
    Dim Sottogruppo As String
    Dim N_riga As Double
    Dim C_Macro As Double
    Dim Id_gruppi As String
    Dim C_idCodice As String
    Dim PP As Double
    Dim P As Double

    Dim SalvaValore As String

    ''' <summary>
    ''' The label is created at field initialization with its text already set.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
