' Defines the designer half of a Windows Forms window. The constructor builds the controls through
' InitializeComponent, and Dispose releases them through the shared component container. The
' class-level fields below hold working state: dates, amounts, counters, page and row positions,
' and arrays of Decimal totals. Any method of the class reads and writes these same instances.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form is built first. The control fields below stay Nothing until
		' InitializeComponent has created them.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Components are released only when Disposing is True. The container then disposes every
		' component that was added to it.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base Dispose runs in both paths, so the form's own resources are released even when
		' Disposing is False.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Combo4 As System.Windows.Forms.ComboBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	''' <summary>
	''' The dialog fields lack WithEvents, so no Handles clause can bind to their events.
	''' </summary>
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Anno As System.Windows.Forms.TextBox
	Public WithEvents Mese As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DCSezionale As System.Windows.Forms.ComboBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Elenco is created with New at field initialisation, before the constructor body runs. The
    ''' controls, by contrast, only exist after InitializeComponent.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
#End Region

    Dim MaxArray As Double
    ''' <summary>
    ''' A single SqlCommand is created with the form and kept as a field. Its settings carry over
    ''' between uses until they are overwritten.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim Stringa_sql As String

    Dim DataDefinitiva As Date
    Dim Mese_Prima As Date
    Dim Mese_Adesso As Date
    Dim Mese_Ultimo As Date
    Dim Liquidazione As Double
    Dim C_Sede As Short

#Region "VariabliLocaliAccredito"
    Dim accredito As Boolean
    Dim i As Integer
    Dim L As Short
    Dim importo As Double
    Dim EuroImporto As String
    Dim Absolute_Position As Double
    Dim Passo_attuale As Double
    Dim Passi As Double
    Dim Stringa, Campo As String
    ''' <summary>
    ''' All three names take the trailing As clause, so each one is a Double.
    ''' </summary>
    Dim S_Tasso, S_Quota, S_Aliquota As Double
    Dim tipo As Double
    Dim NumeroAliquote As Double
    Dim NumeroArticoli As Double
    Dim Pagina As Double
    Dim PaginaPrima As Double
    Dim Riga As Double
    Dim Righe As Double
    Dim Progressivo As Integer
    Dim MemoryFattura As Double
    Dim Memorycontatto As Double
    Dim memorydatafattura As Date
    Dim NomeFile As String
    Dim dataTransazione As Date
    Dim NumeroFattura As String
    Dim NonImp As Double
    Dim Esen As Double
    Dim Escl As Decimal
    Dim Col As Double
    Dim nome As String
    Dim PIva As String
#End Region

    ''' <summary>
    ''' A bound of 99 gives 100 zero-filled elements, indexed 0 to 99.
    ''' </summary>
    Dim DesParzialiArray(99) As Decimal
    Dim TipoArray(99) As Decimal
    ''' <summary>
    ''' These arrays have no size, so they stay Nothing until a ReDim allocates them.
    ''' </summary>
    Dim DescrizioneArray() As String
    Dim DetrArray() As Decimal
    Dim AliqArray() As String
    Dim ImpArray(), IvDArray(), IvNDArray() As Decimal
    Dim PImpArray(), PIvDArray(), PIvNDArray() As Decimal
    Dim TImpArray(), TIvDArray(), TIvNDArray() As Decimal
    Dim F As Double
    ''' <summary>
    ''' The label is created with the form, so it exists before InitializeComponent runs.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

End Class
