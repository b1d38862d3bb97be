' Holds the form's shared state: five DataTables exposed with events, a SqlCommand, export string
' and pair of position counters for each of the R, S, BiB, BiB1 and CB groups, with adapters and
' DataSets for the last three, and running totals in euro and local amounts. The constructor
' builds the controls through InitializeComponent, and Dispose releases the component container
' before the base form.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Each table is created when the form instance is, before the constructor body runs, and
    ''' WithEvents lets handlers bind to its events.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents ElencoS As New System.Data.DataTable
    Public WithEvents ElencoBiB As New System.Data.DataTable
    Public WithEvents ElencoBiB1 As New System.Data.DataTable
    Public WithEvents ElencoCB As New System.Data.DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Filters As System.Windows.Forms.TabPage

    Dim Pagato_euro As Double
    Dim Ricevuto_euro As Double
    Dim Saldo_euro As Double
    Dim StringaExportDataGridR As String
    Dim CommandR As New SqlCommand
    ''' <summary>
    ''' Both names take the type Double, because comma-joined names share the As clause.
    ''' </summary>
    Dim PosStartR, PosDgvR As Double

    Dim StringaExportDataGridS As String
    Dim CommandS As New SqlCommand
    Dim PosStartS, PosDgvS As Double

    Dim daBiB As New SqlDataAdapter
    Dim dsBiB As New DataSet
    Dim StringaCsBiB As String
    Dim CommandBiB As New SqlCommand
    Dim StringaExportDataGridBiB As String
    ''' <summary>
    ''' These counters are Integer, unlike the Double counters of the R and S groups.
    ''' </summary>
    Dim PosStartBiB, PosDgvBiB As Integer
    Dim StatusStripBiB As New StatusStrip
    Dim FilterStatusLabelBiB As New ToolStripStatusLabel

    Dim daBiB1 As New SqlDataAdapter
    Dim dsBiB1 As New DataSet
    Dim StringaCsBiB1 As String
    Dim CommandBiB1 As New SqlCommand
    Dim StringaExportDataGridBiB1 As String
    Dim PosStartBiB1, PosDgvBiB1 As Integer

    Dim daCB As New SqlDataAdapter
    Dim dsCB As New DataSet
    Dim StringaCsCB As String
    Dim CommandCB As New SqlCommand
    Dim StringaExportDataGridSaldiCB As String
    Dim PosStartCB, PosDgvCB As Integer

    Dim Saldo_locale As Double
    Dim Ricevuto_locale As Double
    Dim Pagato_locale As Double

    Dim C_Contatto As Double
    Dim C_tipo As Double
    Dim C_Valuta As Double
    Dim C_Sede As Double
    Dim C_SedeAmm As Double
    Dim C_Conto As Double
    Dim C_Progetto As Double
    Dim C_Conto_Nuovo As Double
    Dim Id_Gruppo_Nuovo As Double
    Dim C_progettorendiconto_old As Double
    Dim InizioPeriodo As Date
    Dim periodo As Date
    Dim Ricalcolo As Boolean
    Dim datac As Date

    ''' <summary>
    ''' The ampersand marks the next letter as the access key.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, when Disposing is
        ' True.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on every call, whatever Disposing is.
        MyBase.Dispose(Disposing)
    End Sub
End Class
