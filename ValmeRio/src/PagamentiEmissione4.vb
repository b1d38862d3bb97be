' Declares the form's designer-managed controls (a tooltip, a two-page tab control, a grid, three
' check boxes and a folder browser dialog) plus a set of private form-level fields that start at
' their type defaults.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public unlike the Friend controls, but the class itself is Friend, so it is still reachable
    ''' only within this assembly.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses, and assigning
    ''' a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents CheckSepa1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

    ''' <summary>
    ''' Typed Object, so member access on it is late-bound, and it is Nothing until assigned.
    ''' </summary>
    Dim currCell As Object
    Dim NomeCellaAnagr As String

    Dim Dstato As String
    ''' <summary>
    ''' Class-level Dim makes these fields Private; each Double starts at 0 until assigned.
    ''' </summary>
    Dim C_ContattoAnagr As Double
    Dim C_ContoBanca As Double
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGridCVS As String
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim PosDgv3 As Integer
    Dim PosStart3 As Integer
    Dim PosDgvCvs As Integer
    Dim PosStartCvs As Integer
    ''' <summary>
    ''' Decimal keeps sums exact where a Double would pick up binary rounding, and it starts at 0.
    ''' </summary>
    Dim Totale As Decimal
    Dim C_BancaFiltra As Double
    Dim C_banca As Double
    Dim C_Valuta As Double
    Dim C_ValutaB As Double
    Dim C_Conto As Double
    Dim C_Fornitore As Double
    Dim C_Pagamento As Double
    Dim C_Stato As Double
    Dim C_Id As Double
    Dim C_progR As Double
    Dim C_sedeCom As Double

    Dim MIOCcorrente As String
    Dim MIOAbi As String
    Dim MioCab As String
    Dim MIOCin As String
    Dim CodiceSia As String
    Dim C_Ccorrente As String
    Dim C_Abi As String
    Dim C_Cab As String
    Dim C_Cin As String

    Dim C_numerodistinta As Double

    ''' <summary>
    ''' Starts False until code sets it.
    ''' </summary>
    Dim Valida As Boolean
    Dim dirSelected As String
    Dim Firma As String
    Dim StringaDistinta As String
    Dim NumeroPagamentoInizio As Double
    Dim NumeroDistinta5 As Double
    Dim NumeroFattura As String
    Dim QuantePagamento As Double
    ''' <summary>
    ''' Starts at Date.MinValue (1 January 0001) until assigned.
    ''' </summary>
    Dim DataComodo As Date
    Dim iii As Double
    Dim StringaFattura As String
    Dim NrLggPag As Double
    Dim NrRegRF As Double
    Dim NumeroPagamentoDistinta As Integer
    Dim NrInizio As Double
    Dim NrNrFine As Double
    Dim P As Double
    Dim PP As Double
    Dim SalvaValore As String

End Class
