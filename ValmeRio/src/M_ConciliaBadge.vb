' Declares the designer half of a Windows Form together with its private working state. The
' constructor builds the controls through InitializeComponent, and Dispose releases the components
' container before the base form's own cleanup. The controls are public WithEvents fields, so
' other code can reach them directly and handlers declared with Handles can attach to their
' events. Below the region sit a SqlClient command, an ADODB recordset and many numeric, date and
' string fields that persist between event handlers for the life of each form instance.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Data

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form must exist before InitializeComponent adds controls to it, and VB also
        ' requires this call to come first in the constructor.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so the managed components are
        ' released only then and not during finalization.
        If Disposing Then
            ' The container can be Nothing when no component needing it was added, and this guard
            ' avoids a NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base cleanup runs in both cases, whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Riga As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents DescrMovimento As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Quota As System.Windows.Forms.TextBox
    Public WithEvents TotaleOriginale As System.Windows.Forms.TextBox
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Sopravvenienza As System.Windows.Forms.TextBox
    Public WithEvents TotaleBadge As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents Combo3 As System.Windows.Forms.ComboBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents DataOrigine As System.Windows.Forms.TextBox
    Public WithEvents DatareportOrigine As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Unlike the controls, this DataTable is created with each form instance, and WithEvents lets
    ''' its row and column events be handled in this class.
    ''' </summary>
    Public WithEvents Elenco_tmp As New DataTable
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' These fields get no initial value, so until a handler assigns them they hold VB defaults:
    ''' False, 0, Nothing for strings and DateTime.MinValue for DataComodo.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' A new command is created with each form instance but has no connection or text here, so both
    ''' must be set before it is executed.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim Val_Data As String
    ''' <summary>
    ''' Being form-level, the recordset keeps its state across handlers, so any earlier open must be
    ''' closed before it is reopened.
    ''' </summary>
    Dim rcd As New ADODB.Recordset
    Dim N_Storno As Double
    Dim C_SedeAmm As Double
    Dim ImportoConVirgola As String
    Dim Visualizzazione As Boolean
    Dim Totale As Double
    Dim ImportoDaRipartire As Double
    Dim Totale_euro As Double
    Dim Stringa_sql As String
    Dim N_riga As Double
    Dim Non_Possibile As Boolean
    ''' <summary>
    ''' AmountOrigine is Decimal while Totale and the other amounts are Double, so arithmetic mixing
    ''' them converts between the two types.
    ''' </summary>
    Dim AmountOrigine As Decimal
    Dim C_Sede As Double
    Dim C_SedeC As Double
    Dim C_IdGruppo As Double
    Dim C_Idmacro As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim id_progettoOrigine As Double
    Dim DataComodo As DateTime
    Dim C_Valuta As Double
    Dim C_IdGruppoOrigine As Double
    Dim C_IdmacroOrigine As Double
    Dim C_ContoOrigine As Double
    Dim C_contattoOrigine As Double
    Dim C_ValutaOrigine As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double
    Dim iii As Double
    Dim C_descrizione As String
    Dim Passi As Double
    Dim C_Donor As Double
    Dim Absolute_Positione As Decimal
    ''' <summary>
    ''' The ampersand makes A the mnemonic of the label's text, and WithEvents lets its Click be
    ''' handled here; being created outside the designer region, it appears only once code adds it
    ''' to a strip.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
