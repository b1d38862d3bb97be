Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are declared WithEvents so that handlers with Handles clauses bind to whatever
    ''' instance the field holds. Assigning a new instance to a field moves those handlers to the
    ''' new instance.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Class-level Dim is Private. Until assigned, numeric fields are 0, Booleans are False and
    ''' Strings are Nothing, so code that reads them before they are set gets these defaults instead
    ''' of an error.
    ''' </summary>
    Dim C_Contatto As Double
    Dim N_BadgeExp As String
    Dim OraPuoi As Boolean
    Private Sezionale_Iva As Double
    Private IdContoiva As Double
    Private tipoiva As String
    ''' <summary>
    ''' Decimal keeps base-10 amounts exact, so 0.1 + 0.2 gives exactly 0.3. Mixing these values
    ''' with the Double fields goes through binary floating point and can add rounding error.
    ''' </summary>
    Dim Calcolo_Iva As Decimal
    Dim Calcolo_Iva_Deducibile As Decimal
    Dim C_TotaleContropartite As Decimal
    Dim C_TotaleFattura As Decimal
    ''' <summary>
    ''' Doubles produced by arithmetic can differ in their last bits, so comparing them with = can
    ''' fail even when the printed numbers look equal.
    ''' </summary>
    Dim C_traiva As Double
    Dim C_tipo As Double
    ''' <summary>
    ''' An unset Date field holds Date.MinValue, 1 January of year 1, which is a valid date and
    ''' passes any check for Nothing.
    ''' </summary>
    Dim C_DataDef As Date
    Dim Data_definitiva As Date
    Dim valida As Boolean
    Dim C_SedeAmm As Double
    Dim SalvaValore As String
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid2 As String
    Dim ImportoConVirgola As String
    Dim Totale As Decimal
    Dim C_Pagamento As Double
    Dim Totale_e As Decimal
    Dim Errore As Boolean
    Dim Stringa_sql As String
    Dim C_Conto As Double
    Dim C_Badge As Double

    '06/07/2016
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double

    Dim C_Valuta As Double
    Dim tuttibi As Double
    Dim N_riga As Double
    Dim C_ValutaOld As Double

End Class
