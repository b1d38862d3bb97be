' Declares the controls and form-level state of a Windows Forms dialog. The constructor builds the
' controls through InitializeComponent, and Dispose releases the designer's component container
' before the base form. Besides the controls, the form holds two DataTables that exist from
' construction and two parallel groups of SQL command, position and export-string fields. It also
' keeps loose scratch values shared by the form's code.
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' InitializeComponent must run before any control field is touched, because the control fields
	''' here are declared without instances.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on explicit disposal, when Disposing is True;
		' during finalization only the base call runs.
		If Disposing Then
			' components stays Nothing if the designer created no container, so this check avoids
			' a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths, so the form's own handle and child controls are still
		' released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command8 As System.Windows.Forms.Button
    ''' <summary>
    ''' Unlike the control fields, this DataTable is created at declaration, so it exists before
    ''' InitializeComponent runs; WithEvents lets the form handle its table events.
    ''' </summary>
    Public WithEvents Pagamenti As New System.Data.DataTable
    Public WithEvents TotalePagamento As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Nome As System.Windows.Forms.TextBox
    Public WithEvents DataScadenza As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents Iddata As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Also created at declaration, so it is never Nothing even before InitializeComponent.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Excl1 As System.Windows.Forms.CheckBox
    Public WithEvents Excl2 As System.Windows.Forms.CheckBox
    Public WithEvents Excl3 As System.Windows.Forms.CheckBox
    Public WithEvents Solo3 As System.Windows.Forms.CheckBox
    Public WithEvents Solo2 As System.Windows.Forms.CheckBox
    Public WithEvents Solo1 As System.Windows.Forms.CheckBox
    Public WithEvents Solo5 As System.Windows.Forms.CheckBox
    Public WithEvents Excl4 As System.Windows.Forms.CheckBox
    Public WithEvents Solo4 As System.Windows.Forms.CheckBox
    Public WithEvents Excl5 As System.Windows.Forms.CheckBox
    Public WithEvents Solo6 As System.Windows.Forms.CheckBox
#End Region

    ''' <summary>
    ''' The command and the three fields after it are one group with suffix 2; the group below
    ''' mirrors it with suffix 1.
    ''' </summary>
    Dim Command02 As SqlCommand = New SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String

    Dim Command01 As SqlCommand = New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String


    Dim Val_Data As String
    Dim Val_data1 As DateTime
    Dim PP As Double
    Dim P As Double
    Dim MemNomesocietà As String
    Dim iii As Double
    Dim C_IdTransazione As Double
    Dim tblinput4 As String
    Dim Valore As String
    Dim SaveText As String
    Dim sql As String
    Dim valore_1 As String
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' All three names in this declaration are typed Double.
    ''' </summary>
    Dim C_IdConto, C_IdGruppo, N_riga As Double
    Dim SalvaValore, SalvaValoreVal As String
    Dim NrIni As Double
    Dim NrEnd As Double
    ''' <summary>
    ''' Created at field initialization; in Windows Forms text, the ampersand marks the next letter
    ''' as the mnemonic.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
