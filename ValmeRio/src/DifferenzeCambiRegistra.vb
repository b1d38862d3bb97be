' Declares a Windows form, the controls it exposes and the private state fields it keeps. The
' constructor builds the controls through InitializeComponent. Dispose releases the designer
' component container before handing off to the base form. Because the controls are declared
' WithEvents, any Handles clauses bind when each control is assigned. Elenco, the SqlCommand
' fields and ShowAllLabel, by contrast, are created with the form itself.
Imports System.Resources
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code"
	''' <summary>
	''' MyBase.New must come first so the base form exists before InitializeComponent assigns the
	''' WithEvents controls and binds their handlers.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose (Disposing True), not when
		' called with False.
		If Disposing Then
			' The container can be Nothing when no designer component was ever added, so this
			' check guards the call.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs whatever the value of Disposing, so the base form always releases its own
		' resources.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents VDiffCambio As System.Windows.Forms.TextBox
	Public WithEvents Text4 As System.Windows.Forms.TextBox
	Public WithEvents SCambioP As System.Windows.Forms.TextBox
	Public WithEvents SCambioA As System.Windows.Forms.TextBox
	Public WithEvents DCCommand2 As System.Windows.Forms.Button
	Public WithEvents VFdoRischiCambioP As System.Windows.Forms.TextBox
	Public WithEvents VFdoRischiCambioA As System.Windows.Forms.TextBox
	Public WithEvents DCCommand6 As System.Windows.Forms.Button
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label111 As System.Windows.Forms.Label
	Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike the controls above, this DataTable exists from construction rather than being Nothing
    ''' until assigned.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Friend WithEvents CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
#End Region

	Dim Valore_Data As String
	''' <summary>
	''' Created with the form, with no connection or command text at construction.
	''' </summary>
	Dim Command01 As New SqlCommand
	Dim PosDgv1, PosStart1 As Integer
	Dim StringaExportDataGrid1 As String
    Dim StringaExportDGADataGrid1 As String
	Dim Risultato_Data As Boolean
	Dim N_regI, N_RegF As Integer
	Dim C_DataEsercizio As Date
	Dim C_Progetto As Double
	''' <summary>
	''' One Dim with no type on the earlier names makes all five of them String.
	''' </summary>
	Dim TblOutput, tblinput1, TblInput, TblInput3, Risposta As String
	Dim stDocName As String
	Dim C_Sede As Double
	Dim ContoMemoria As Integer
	Dim ContattoMemoria As Integer
	Dim C_Valuta As Double
	Dim ProgressivoEuro As Decimal
	Dim ProgressivoLocal As Decimal
	Dim C_ContoF As Double
	Dim CP_Conto As Double
	Dim Passi As Decimal
	Dim Passo_attuale As Decimal
	Dim DateStart As Date
	Dim DateEnd As Date
	Dim DataComodo As Date
	Dim NomeFile As String
	Dim CalcoloForfait As Decimal
	Dim Absolute_Positione As Decimal
	Dim Differenza As Decimal
	Dim Absolute_Positione2 As Decimal
	Dim Passi2 As Decimal
	Dim ImportoSpeso As Decimal
	Dim ImportoForfaitRegistrato As Decimal
	Dim Id_Riga As Integer
	Dim passi_attuale As Decimal

	Dim NomeTabella As String
    Dim C_Comp As Double
	Dim C_Amm As Double

    Dim iii As Double
	Dim N_riga As Integer

	Dim N_TransL1 As Double
	Dim PassiBarra As Double
	Dim PosizioneBarra As Decimal


	Dim Euro As Double
	Dim importo As Double
	Dim DValuta As Double
	Dim ImportoD As Double
	Dim EuroD As Double
	Dim SalvaSA As Boolean
	Dim SalvaSC As Boolean
    Dim Inizio As Integer
    Dim Fine As Integer
    ''' <summary>
    ''' Like Command01, these start with no connection or text set.
    ''' </summary>
    Dim Command As New SqlCommand
    Dim Command4 As New SqlCommand
    Dim Command05 As New SqlCommand
    Dim StringaExportDCDataGrid1 As String
    Dim DCDataComodo As Date
    Dim DCNomeFile As String


    Dim valida As Boolean
    Dim Rig As Integer
    ''' <summary>
    ''' Constructed with its caption at field initialization, so it exists before the constructor
    ''' body runs.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
End Class
