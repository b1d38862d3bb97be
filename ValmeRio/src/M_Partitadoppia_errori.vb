' Declares the designer-side half of a Windows Form: option buttons, text boxes for deposit and
' withdrawal amounts, command buttons, group boxes, a DataGridView and a DataTable, plus private
' fields for amounts, SQL text and record codes. The constructor only runs InitializeComponent,
' which builds and lays out the controls. Dispose releases the designer's component container
' before handing off to the base Form.
Imports System.Data.OleDb

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System

Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class M_Partitadoppia_errori
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Importodepositi As System.Windows.Forms.TextBox
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Data As System.Windows.Forms.TextBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Elenco is created when the form's fields are initialized, so it already exists when
    ''' InitializeComponent runs; WithEvents lets methods attach to its table events through Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    Private C_SedeAmm As Double
    Private C_SedeComp As Double
    ''' <summary>
    ''' One SqlCommand is created per form instance and no connection is assigned to it here.
    ''' </summary>
    Private Command02 As New SqlCommand

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer

    Dim StringaExportDataGrid2 As String

    Dim ImportoConVirgola As String
    Dim Visualizzazione As Boolean
    Dim Ripeti1 As Boolean

    Dim Totale As Double

    Dim SalvaValore As String

    Dim Totale_e As Decimal

    Dim Stringa_sql As String
    Dim sql As String
    Dim N_riga As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_progettorendiconto_old As Double
    Dim C_IdGruppo As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    Dim C_Valuta As Double
    Dim C_Sede As Integer
    Dim tuttibi As Integer
    Dim C_descrizione As String
    Dim Correzione As Boolean
    Dim Chiudi As Boolean
    Dim Modifica_progettorendiconto As Boolean

    ''' <summary>
    ''' Created with the form; in Windows Forms item text the ampersand marks the following letter
    ''' as the mnemonic.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (Disposing True), not during
        ' finalization; the Nothing check covers a form whose container was never created.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever the value of Disposing, so the base Form always releases its own
        ' resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
