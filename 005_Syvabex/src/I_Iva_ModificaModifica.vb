Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Numeric fields start at 0 and Boolean fields at False, so a 0 read before assignment cannot
    ''' be told apart from a code that was never set.
    ''' </summary>
    Private C_Contatto As Double
    Private C_Badge As Double
    Private OraPuoi As Boolean
    Private Sezionale_Iva As Double
    Private IdContoiva As Double

    Private tipoiva As String

    ''' <summary>
    ''' Tax and totals are Decimal to keep money sums free of binary rounding; mixing them with the
    ''' Double fields below converts implicitly and can bring rounding back.
    ''' </summary>
    Private Calcolo_Iva As Decimal
    Private Calcolo_Iva_Deducibile As Decimal
    Private C_TotaleContropartite As Decimal
    Private C_TotaleFattura As Decimal
    ''' <summary>
    ''' Held as Double, unlike the Decimal amounts above, so any arithmetic combining the two
    ''' converts between types.
    ''' </summary>
    Private C_traiva As Double
    Private C_tipo As Double
    Private C_TassoRend As Double
    Private C_valRend As String
    ''' <summary>
    ''' Until assigned, both dates hold DateTime.MinValue rather than Nothing, so an unset date has
    ''' to be tested against that value.
    ''' </summary>
    Private C_DataDef As DateTime
    Private Data_definitiva As DateTime

    Private valida As Boolean

    Private IdGruppoIva As Double
    Private C_SedeAmm As Double
    ''' <summary>
    ''' Dim at class level declares a Private field, the same access as the fields around it.
    ''' </summary>
    Dim Command01 As SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Private Nr_ContatorePd As Double
    Private Nr_ContatorePdGC As Double
    Private StringaExportDataGrid2 As String
    Private ImportoConVirgola As String
    Private Totale As Decimal
    Private C_Pagamento As Double
    Private Totale_e As Decimal
    Private Errore As Boolean
    Private Stringa_sql As String
    Private Intra As Boolean
    Private C_Conto As Double
    Private C_Progetto As Double
    Private C_ProgettoRendiconto As Double
    Private C_Valuta As Double
    Private tuttibi As Double
    Private SalvaValore As String
    Private N_BadgeExp As String
    Private N_riga As Double
    Private C_ValutaOld As Double
    Private N_riga_intestazione As Double
End Class
