' Declares the designer-managed part of a Windows form. The constructor builds the controls
' through InitializeComponent, and Dispose releases the component container before handing off to
' the base form. Controls are declared WithEvents so handlers can attach to them with Handles
' clauses. The private fields below them hold per-form state: reusable SqlCommand objects, an
' ADODB recordset, integer grid positions and export strings. Their values persist between event
' calls for the lifetime of the form instance.
Imports ADODB
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' MyBase.New must run first so the base Form exists when InitializeComponent creates and
		' adds controls to it.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Components are released only on an explicit Dispose call, not on the finalizer path,
		' where Disposing is False.
		If Disposing Then
			' components stays Nothing if the designer registered no container-owned components,
			' so the check avoids a null reference.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs in both cases so the form's own handle and child controls are always
		' released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ImportoEmissione As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Being initialized at declaration, Elenco is an empty table from construction onward, never
    ''' Nothing.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents TotaleDistinta As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents lblLabels3 As System.Windows.Forms.Label
    Public WithEvents lblLabels2 As System.Windows.Forms.Label
    Public WithEvents lblLabels1 As System.Windows.Forms.Label
    Public WithEvents lblLabels0 As System.Windows.Forms.Label
    Public WithEvents lblLabels4 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents DataGridCVS As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSepa As System.Windows.Forms.CheckBox
#End Region
    ''' <summary>
    ''' Each command is created once per form and can be reused by resetting its text and parameters
    ''' before each execution.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim Command03 As New SqlCommand
    Dim Command04 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim PosDgv3 As Integer
    Dim PosStart3 As Integer
    Dim PosDgv4 As Integer
    Dim PosStart4 As Integer
    Dim PosStartCvs As Integer
    Dim PosDgvCvs As Integer
    Dim colDonor As New DataGridViewComboBoxColumn
    Dim NomeCellaAnagr As String
    Dim C_ContattoAnagr As Double
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGridView1 As String
    Dim StringaExportDataGrid3 As String
    Dim StringaExportDataGridCVS As String
    Dim C_Stato As Double
    Dim C_ContoBanca As Double
    Dim valida As Boolean
    Dim dirSelected As String
    Dim PP As Decimal
    Dim P As Decimal
    Dim NrInizio As Double
    Dim NrNrFine As Double
    Dim NumeroPagamentoInizio As Double
    Dim NumeroDistinta5 As Double
    Dim NumeroFattura As String
    Dim QuantePagamento As Double
    Dim MIOccorrente As String
    Dim MIOCodAbi As String
    Dim MioCodCab As String
    Dim CodiceSia As String
    Dim idCliente As String
    Dim DataComodo As Date
    Dim iii As Double
    Dim StringaFattura As String
    Dim C_valuta As Double
    Dim NrLggPag As Double
    Dim NrRegRF As Double
    Dim C_IBAN As String
    Dim Firma As String
    Dim StringaDistinta As String
    ''' <summary>
    ''' A single recordset is shared at form level, so it has to be closed before being opened again
    ''' with another query.
    ''' </summary>
    Dim rcd As New ADODB.Recordset
    Dim SalvaValore As String
    Dim NumeroPagamentoDistinta As Integer
    ''' <summary>
    ''' Field initializers run right after MyBase.New, so this label already exists before
    ''' InitializeComponent is called.
    ''' </summary>
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

End Class
