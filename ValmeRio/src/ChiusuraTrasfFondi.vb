' Designer-side partial part of a Windows Forms form that declares its controls, a `DataTable`
' named `righe`, two SQL commands, and private numeric and text fields for amounts, row counters
' and progress-bar stepping. The constructor runs `InitializeComponent` before any other code
' touches these fields. `Dispose` releases the `components` container before handing control to
' the base `Form`.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Nr_RecordC_Trasf As System.Windows.Forms.TextBox
    Public WithEvents DescrizioneC_Trasf As System.Windows.Forms.TextBox
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2C_Trasf As System.Windows.Forms.Button
    Public WithEvents Command7C_Trasf As System.Windows.Forms.Button
    Public WithEvents BalanceC_Trasf As System.Windows.Forms.TextBox
    Public WithEvents TDareC_Trasf As System.Windows.Forms.TextBox
    Public WithEvents TAvereC_Trasf As System.Windows.Forms.TextBox
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created at field initialisation, so `righe` already exists before the constructor body runs;
    ''' `WithEvents` lets handlers declared with `Handles righe` attach to its events.
    ''' </summary>
    Public WithEvents righe As New System.Data.DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DataGridC_Trasf As System.Windows.Forms.DataGridView
    Public WithEvents DcSedi As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

#Region "Dichiarazioni"
    Dim valida As Boolean
    ''' <summary>
    ''' Each form instance gets its own pair of command objects, so their parameters and text are
    ''' not shared between open forms.
    ''' </summary>
    Private Command01 As New SqlClient.SqlCommand
    Private Command02 As New SqlClient.SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Private C_Progetto As Double
    Private C_Sede As Double
    Private PassiBarra As Double
    Private PosizioneBarra As Decimal
    Private iii As Double
    ''' <summary>
    ''' The transfer amounts are held as `Double`, so sums of many rows can carry binary rounding
    ''' error.
    ''' </summary>
    Private EuroInviatiC_Trasf As Double
    Private EuroGiratiC_Trasf As Double
    Private EuroDaGirareC_TRasf As Double
    Private ValutaDaGirareC_Trasf As Double
    Private EuroRicevutiC_Trasf As Double
    Private N_rigaC_Trasf As Integer
    Private NomeTabellaC_Trasf As String
#End Region

    ''' <summary>
    ''' Because of `WithEvents`, handlers can bind to this label's events once it is placed on a
    ''' strip.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' `Disposing` is true only on an explicit `Dispose` call, not from the finalizer, so
        ' managed components are released only in that case.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases, so the base form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub

End Class
