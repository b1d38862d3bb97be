Imports System.ComponentModel
Imports System.Data.SqlClient

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The class is Friend, so these Public controls are reachable only from inside this assembly,
    ''' just like the Friend ones below.
    ''' </summary>
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents BPNDataBusta As System.Windows.Forms.TextBox
    Public WithEvents BPNData As System.Windows.Forms.TextBox
    Public WithEvents BPNDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents BPNComboSede As System.Windows.Forms.ComboBox
    Public WithEvents BPNField As System.Windows.Forms.ComboBox
    Public WithEvents BPNLabel29 As System.Windows.Forms.Label
    Public WithEvents BPNLabel9 As System.Windows.Forms.Label
    Public WithEvents BPNLabel3 As System.Windows.Forms.Label
    Public WithEvents BPNLabel2 As System.Windows.Forms.Label
    Public WithEvents BPNLabel22 As System.Windows.Forms.Label
    Public WithEvents BPNLabel1 As System.Windows.Forms.Label
    Public WithEvents BPNFrame1 As System.Windows.Forms.GroupBox
    Public WithEvents BPNSaldo As System.Windows.Forms.TextBox
    Public WithEvents BPNAvere As System.Windows.Forms.TextBox
    Public WithEvents BPNDare As System.Windows.Forms.TextBox
    Public WithEvents BPNCheck1 As System.Windows.Forms.CheckBox
    Public WithEvents BPNS_budget As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This table is created when the field is initialised, so it is never Nothing when form code
    ''' runs. Because it is WithEvents, assigning a new table moves any Handles-bound handlers to
    ''' it.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
#End Region

    Private C_SedeAmm As Double
    Private C_Stato As Double
    ''' <summary>
    ''' Each form instance gets one command object. A connection and command text must be set before
    ''' it is executed, or SqlCommand throws.
    ''' </summary>
    Dim Command02 As SqlCommand = New SqlCommand
    Private PosDgv1 As Integer
    Private PosStart1 As Integer
    Private StringaExportDGBustaPaga As String
    Private ImportoConVirgola As String
    Private Totale As Double
    Private C_IdentificaSedePerValuta As Double
    ''' <summary>
    ''' Decimal keeps money sums exact: 0.1 + 0.2 gives 0.3, while in Double it gives
    ''' 0.30000000000000004.
    ''' </summary>
    Dim Totale_e As Decimal
    Dim NomeDip As String
    Dim Ripartisci As Boolean                   'valuta la presenza del Progetto di tipo Ripartisci
    Dim C_Conto As Double                      'var Conto utilizzata per il calcolo della ripartizione per Conto
    Dim C_ContoPr As Double                      'var Conto utilizzata per il calcolo della ripartizione per Conto PR
    Dim C_Contatto As Double                   'var Contatto utilizzata per il calcolo della ripartizione per Contatto
    Dim C_Creditore As Double                   'var Creditore utilizzata per il calcolo della ripartizione per Creditore / dip 
    Dim C_TipoAnagrafica As Double              'var TipoAnagrafica utilizzata per dcFam....
    Dim C_TipoAnagraficaNew As Double           'var TipoAnagraficaNew  utilizzata per dcCliente, dcFornitore. dcBanca, dcDip, dcAnagra....
    Dim C_ProgettoRendiconto As Double          'var ProgettoRendiconto utilizzata per il calcolo dei progetti/Rendicontoche non rendicontano
    Dim C_Valuta As Double                      'var valuta utilizzata per la ripartiozione 
    Dim C_riga As Double
    Dim SalvaValore As String
    ''' <summary>
    ''' This label is created with the form rather than in InitializeComponent. WithEvents lets
    ''' Handles clauses bind its Click event.
    ''' </summary>
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' The debugger steps over this constructor when Just My Code is enabled.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' This must stay the first statement. The field initializers (Elenco, Command02,
        ' ShowAllLabel) run right after it, so they exist before InitializeComponent wires up
        ' controls and handlers.
        MyBase.New()
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

End Class
