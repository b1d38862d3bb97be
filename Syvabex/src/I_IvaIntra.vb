' Declares the state of a Windows form, namely a grid, a panel, an event-raising data table, one
' reusable SQL command and many private scalar fields, and its constructor builds the designer
' controls.
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Created together with the form and declared WithEvents, so the table always exists and its
    ''' events can be handled through Handles clauses.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Fields declared with Dim at class level are private to the form and keep their values for as
    ''' long as the form instance lives.
    ''' </summary>
    Dim C_Contatto As Double
    Dim OraPuoi As Boolean
    Dim Sezionale_Iva As Double
    Dim IdContoiva As Double
    Dim tipoiva As String
    Dim Calcolo_Iva As Decimal
    Dim Calcolo_Iva_Deducibile As Decimal
    Dim C_TotaleContropartite As Decimal
    Dim C_TotaleFattura As Decimal
    Dim C_traiva As Double
    Dim C_tipo As Double
    Dim SalvaValore As String
    Dim C_DataDef As Date
    Dim Data_definitiva As Date
    Dim valida As Boolean
    Dim C_SedeAmm As Double
    Dim IdGruppoIva As Double
    ''' <summary>
    ''' One command object is created per form instance rather than per query.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim C_TassoRend As Decimal
    Dim C_ValRend As String
    Dim Nr_ContatorePd As Double
    Dim Nr_ContatorePdGC As Double
    Dim Nr_Contatore As Double
    Dim StringaExportDataGrid2 As String
    Dim ImportoConVirgola As String
    Dim Totale As Decimal
    Dim C_Pagamento As Double
    Dim Totale_e As Decimal
    Dim Errore As Boolean
    Dim Stringa_sql As String
    Dim C_Conto As Double
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_Valuta As Double
    Dim tuttibi As Double
    Dim N_riga As Double
    Dim C_ValutaOld As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' InitializeComponent must run first so that the designer controls exist before any later
    ''' setup uses them.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione struttura.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

End Class
