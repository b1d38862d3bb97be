' Defines a designer-managed Windows Form that holds public dialogs, a language combo box, a
' DataTable and private Double code fields. A constructor builds the controls and an override
' disposes them.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Data.Sql
Imports System.Windows.Forms.MenuItem
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The base Form is constructed first, then InitializeComponent builds the controls.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The component container is released only on an explicit Dispose call, and only if it was
		' created.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base dispose runs in every case, after the container is released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	''' <summary>
	''' Created at declaration, so Elenco exists even before InitializeComponent runs.
	''' </summary>
	Public WithEvents Elenco As New DataTable
	Public CommonDialog1 As OpenFileDialog
	Public CommonDialog1Save As SaveFileDialog
	Public CommonDialog1Font As FontDialog
	Public CommonDialog1Color As ColorDialog
	Public CommonDialog1Print As PrintDialog
#End Region

    Dim C_Stato As Double
    ''' <summary>
    ''' One SqlCommand per form instance, shared by the form's members.
    ''' </summary>
    Dim Command As New SqlCommand
    Dim StringaExportDataGrid1 As String
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    Dim C_ProgettoAmm As Double
    Dim C_ContoContatto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    Dim C_SedeAmm As Double
    Dim C_ContoFondoAmm As Double
    Dim C_ContoFondo As Double
    Dim C_Conto As Double
    Dim C_ContoQuota As Double
    Dim C_ContoQuotaAmm As Double
    Dim N_riga As Double
    Dim C_Conservazione As Double
    Dim C_Valuta As Double
    Dim C_Procedura As Double
    Dim iii As Double
    ''' <summary>
    ''' Declared WithEvents so that handlers can attach through Handles.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
