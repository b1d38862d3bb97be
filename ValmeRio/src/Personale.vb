' Declares the controls and private working fields of a Windows Forms form, along with a
' constructor that builds its designer controls and a Dispose override that releases the
' designer's component container.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports vb = Microsoft.VisualBasic
Imports System.Threading.Thread
Imports System.Environment


<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The WithEvents modifier lets methods with Handles clauses attach to these buttons and text
    ''' boxes whenever the field is assigned.
    ''' </summary>
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Anno1 As System.Windows.Forms.TextBox
    Public WithEvents Anno As System.Windows.Forms.TextBox
    Public WithEvents Mese0 As System.Windows.Forms.TextBox
    Public WithEvents Mese1 As System.Windows.Forms.TextBox
    Public WithEvents Mese2 As System.Windows.Forms.TextBox
    Public WithEvents Mese3 As System.Windows.Forms.TextBox
    Public WithEvents Mese4 As System.Windows.Forms.TextBox
    Public WithEvents Mese5 As System.Windows.Forms.TextBox
    Public WithEvents Mese6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created with New at construction, so it is never Nothing when first used, and WithEvents
    ''' allows its DataTable events to be handled.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable

    ''' <summary>
    ''' One SqlCommand instance is created with the form and shared by any code that uses this
    ''' field.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim mesi As Double
    Dim DayOfyear As Double
    Dim MonthOfYear As Double
    Dim MesiCaricati As Double
    Private Differenza As Decimal
    Private Errore As Double
    Private conta As Double
    Private Val_Data As String
    Private C_Conto As Double
    Private valida As Boolean
    Private C_Contatto1 As Double, C_Valuta As Double
    Private Valore As Double
    Private DataFineContratto As Date
    Private ImportoConVirgola As String
    Private C_Progetto As Double
    Private CalcolaBudget As Decimal
    Private C_Contatto As Double        ' Per la metodica delle tendine
    Private C_tipo As Double        ' Per la metodica delle tendine
    Private C_funzione As Double        ' Per la metodica delle tendine
    Private C_contratto As Double        ' Per la metodica delle tendine
    Private C_Sede As Double        ' Per la metodica delle tendine
    ''' <summary>
    ''' Created at construction rather than in InitializeComponent, and WithEvents lets its events
    ''' be handled.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before any other code
    ''' touches them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose call, not from finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both paths so the form's own resources are freed.
        MyBase.Dispose(Disposing)
    End Sub

End Class
