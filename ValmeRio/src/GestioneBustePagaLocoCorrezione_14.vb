' Partial designer-generated Windows Forms form whose constructor only calls InitializeComponent,
' followed by form-level fields that each instance keeps as state for its lifetime.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DebuggerNonUserCode lets the debugger step over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The table starts empty when the form is constructed, and WithEvents lets Handles clauses
    ''' receive its events.
    ''' </summary>
    Public WithEvents campi_xls As System.Data.DataTable = New System.Data.DataTable

    Dim I_progetto As Double
    ''' <summary>
    ''' A single command object is created with the form and can be reused.
    ''' </summary>
    Dim Command02 As New SqlClient.SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String
    Dim C_Contatto As Double
    Dim C_Conto As Integer
    Dim C_contoCp As Double
    Dim C_Fornitore As Double
    Dim C_Irpef As Double
    Dim c_conto1 As Integer
    Dim Cd_conto As Double
    Dim C_Personalizza As Boolean
    Dim Id_Pagamento As Integer
    Dim percentualeprogetto As Double
    Dim C_valuta As Double
    Dim C_valutaPagamento As Double
    Dim TipoAnagrafica As Integer
    Dim Cd_Progetto As Double
    Dim Cd_descrizione As String
    Dim Id_busta_dettaglio As Double
    Dim ImportoConVirgola As String
    Dim TipoCollaboratore As Double
    Dim Sede_Passaggio_Pagamento As Integer
    Dim Errore_Dati As Boolean
    Dim collaboratore As String
    Dim TextValuta As String
    Dim DataInizio As Date
    Dim C_SedeAmmPag As Double
    Dim C_SedeAmm As Double
    Dim Controlli As Integer
    ''' <summary>
    ''' A VB upper bound of 5 gives six elements, indexes 0 to 5.
    ''' </summary>
    Dim ArrOneri(5) As Integer
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
End Class
