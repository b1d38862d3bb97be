' Declares the designer-generated half of a Windows form: a file-open dialog, four data grids, a
' panel and a tab page, each declared WithEvents so handlers elsewhere in the partial class can
' attach to them with Handles clauses, plus form-level fields. Because the fields are class
' members, every method of the form shares them, and their values persist between calls until
' reassigned. None is initialised here, so each starts at its type default: 0 for Double and
' Decimal, False for Boolean, Nothing for String and arrays, and Date.MinValue for Date.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Sql

Imports CtlTextBox
Imports DGEdit
Imports System.Windows.Forms


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage

    Dim C_ContattoPag As Double
    Dim C_contoPag As Double


    Dim L_BadgeCol As Boolean
    Dim C_BadgeO As String


    Dim C_Pagamento As Double
    Dim C_Tipo_Contatto As Double
    Dim Sezionale_Iva As Double
    Dim C_ContoIrpef As Double
    Dim C_ContoCassa As Double
    Dim Tipoiva As String

    ''' <summary>
    ''' An unset Date holds Date.MinValue, which is also what comparing a Date with Nothing tests in
    ''' Visual Basic.
    ''' </summary>
    Dim C_DataDef As Date
    Dim Data_definitiva As Date

    Dim C_Traiva As Double
    Dim C_QuotaDeduzione As Double
    Dim C_Deduci As Boolean
    Dim C_Aliq As Double
    Dim C_Articolo As Double
    Dim C_SedeAn As Double
    Dim C_StatoAn As Double
    ''' <summary>
    ''' These flags start False and are not reset by anything shown, so a value left True by one run
    ''' stays True for the next run on the same form instance.
    ''' </summary>
    Dim FE_Header As Boolean
    Dim FE_IdInvia As Boolean
    Dim FE_For1 As Boolean
    Dim FE_Cliente As Boolean
    Dim FE_DatiGen As Boolean
    Dim FE_Corpo As Boolean
    Dim FE_Piede As Boolean
    Dim FE_RitFisc As Boolean
    Dim FE_Cassa As Boolean

    Dim C_Stato As Double, C_ProgettoR As Double, C_SedeComp As Double, C_SedeAmm As Double, C_Contatto As Double, C_Conto As Double, C_Valuta As Double


    Dim SalvaValore As String
    Dim PosDgv1 As Double
    Dim PosStart1 As Double

    Dim PosDgv3 As Double
    Dim PosStart3 As Double
    Dim NomeCella As String


    Dim C_Description As String
    Dim RigDG As Double
    Dim C_Riga As Integer

    Dim C_Codice As String
    Dim C_CodiceFor As String
    Dim C_IdPaese As String
    Dim C_IdParIvaC As String
    Dim C_FormatoTrasmissione As String
    Dim C_CodiceDestinatario As String
    Dim C_CodiceFiscale As String
    Dim C_NomeSocietà As String
    Dim C_Nome As String
    Dim C_cognome As String
    Dim C_NomeCognome As String

    Dim C_Indirizzo As String
    Dim C_CAP As String
    Dim C_Città As String
    Dim C_StatoOProvincia As String
    Dim C_Nazione As String

    Dim C_IdPaese1 As String
    Dim C_IdCodice As String
    Dim C_TipoDocumento As String
    Dim C_ISOVal As String
    Dim C_Data As Date
    Dim C_Numero As String
    ''' <summary>
    ''' Amounts use Decimal, which stores decimal fractions exactly, so totals built from these
    ''' fields avoid the binary rounding error Double would add.
    ''' </summary>
    Dim C_ImportoTotaleDocumento As Decimal
    Dim C_Causale As String

    ''' <summary>
    ''' These arrays have no bounds, so they stay Nothing until sized with ReDim or assigned, and
    ''' indexing one earlier throws a NullReferenceException.
    ''' </summary>
    Dim C_NumeroLinea() As Double
    Dim C_Descrizione() As String
    Dim C_Quantita() As Decimal
    Dim C_PrezzoUnitario() As Decimal
    Dim C_PrezzoTotale() As Decimal
    Dim C_AliquotaIVA() As Decimal


    Dim C_ImpRF() As String

    Dim C_RitFisc As Decimal
    Dim C_AliqRF As Decimal
    Dim C_CausRF As String

    Dim C_TipoCassa As String
    Dim C_AlCassa As Decimal
    Dim C_ImportoCassa As Decimal
    Dim C_ImponibileCassa As Decimal
    Dim C_AliquotaIVACassa As Decimal
    Dim C_RitCassa As String

    Dim C_AliquotaIVAP() As Decimal
    Dim C_ImponibileImporto() As Decimal
    Dim C_Imposta() As Decimal

    Dim C_EsigibilitaIVA() As String
    Dim C_RiferimentoNormativo() As String

    Dim C_CondizioniPagamento As String
    Dim C_ModalitaPagamento As String
    ''' <summary>
    ''' Like the other Date fields, this stays Date.MinValue until assigned.
    ''' </summary>
    Dim C_DataScadenzaPagamento As Date
    Dim C_ImportoPagamento As Decimal

    Dim C_IBAN As String

    Dim C_DataTransazione As Date


End Class
