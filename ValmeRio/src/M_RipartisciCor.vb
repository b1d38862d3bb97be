' Declares the controls and working fields of a Windows form that uses SQL Server client types.
' Construction builds the controls through InitializeComponent, and disposal releases the
' designer's component container before the base form.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Friend WithEvents Riga As System.Windows.Forms.TextBox
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Command13 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    ''' <summary>
    ''' The DataTable is created once per form instance, and WithEvents lets its events be handled
    ''' with Handles clauses.
    ''' </summary>
    Public WithEvents Elenco_tmp As New DataTable

    Private AvereOrigine As Decimal
    Private DareOrigine As Decimal

    ''' <summary>
    ''' One SqlCommand object is created with the form instead of one per query.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim ImportoConVirgola As String
    Dim Visualizzazione As Boolean
    Dim Totale As Double
    Dim ImportoDaRipartire As Double
    Dim Totale_euro As Double
    Dim Stringa_sql As String
    Dim Non_Possibile As Boolean
    Dim SedeDare As Decimal
    Dim SedeAvere As Decimal
    Dim LocaleDare As Decimal
    Dim C_Donor As Double
    Dim LocaleAvere As Decimal
    Dim C_Idmacro As Double
    Dim DataComodo As Date
    Dim C_Progetto As Double
    Dim Controlla_BustaPaga As Boolean
    Dim C_Sede As Double
    Dim C_progettoOrigine As Double
    Dim C_IdmacroOrigine As Double
    Dim C_contattoOrigine As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double

    Dim iii As Double
    Dim Passi As Double
    Dim PP As Double

    ''' <summary>
    ''' The ampersand in the label text marks the following letter as a mnemonic rather than
    ''' printing it.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Field initializers such as the DataTable, SqlCommand and status label run before this body,
    ''' so they already exist when InitializeComponent runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so owned components are released
        ' then but not during finalization.
        If Disposing Then
            ' The container can be Nothing when no designer component needed one.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on both paths, whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub

End Class
