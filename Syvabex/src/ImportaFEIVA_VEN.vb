' Holds the state of a designer-generated partial Windows Forms class: a file-open dialog, numeric
' fields typed as Double, boolean flags, and scalar and array fields grouped under the section
' comments below. Only declarations appear here, so each field starts at its type's default (0,
' False, Nothing or Date.MinValue) until something assigns it.
Imports System.Data.SqlClient
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to the dialog's events through Handles clauses.
    ''' </summary>
    Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' A class-level Dim declares a Private field, so these fields are as private as the ones
    ''' marked Private below.
    ''' </summary>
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
    ''' All nine flags start False.
    ''' </summary>
    Dim FE_Header As Boolean, FE_IdInvia As Boolean, FE_For1 As Boolean, FE_Cliente As Boolean
    Dim FE_DatiGen As Boolean, FE_Corpo As Boolean, FE_Piede As Boolean, FE_RitFisc As Boolean, FE_Cassa As Boolean
    Dim C_Stato As Double
    Dim C_ProgettoR As Double
    Dim C_SedeComp As Double
    Dim C_SedeAmm As Double
    Dim C_Contatto As Double
    Dim C_Conto As Double
    Dim C_Valuta As Double

    Private SalvaValore As String


    Private PosDgv1 As Double, PosStart1 As Double
    Private PosDgv3 As Double, PosStart3 As Double
    Private NomeCella As String, C_Description As String
    Private RigDG As Double, C_Riga As Integer

    ' IDTRASMITTENTE
    Private C_Codice As String
    Private C_CodiceFor As String
    Private C_IdPaese As String

    '-->DATANAGRAFICI<--
    '--> Dati identificativi <--
    Private C_IdPaese1 As String
    Private C_IdCodice As String
    '--> CEDENTE / PRESTATORE <--
    Private C_IdParIvaC As String
    Private C_FormatoTrasmissione As String
    Private C_CodiceDestinatario As String
    Private C_CodiceFiscale As String
    Private C_NomeSocietà As String
    Private C_Nome As String
    Private C_cognome As String
    Private C_NomeCognome As String

    '--> SEDE <--
    Private C_Indirizzo As String
    Private C_CAP As String
    Private C_Città As String
    Private C_StatoOProvincia As String
    Private C_Nazione As String

    '--> CESSIONARIO COMMITTENTE <--

    '--DATI GENERALI <--
    Private C_TipoDocumento As String
    Private C_ISOVal As String
    Private C_Data As Date
    Private C_Numero As String
    ''' <summary>
    ''' Decimal rather than Double keeps currency amounts exact in base ten, so adding line amounts
    ''' does not introduce binary rounding error.
    ''' </summary>
    Private C_ImportoTotaleDocumento As Decimal
    Private C_Causale As String
    '-->DATI BENI SERVIZI<--
    '--> Dettaglio linea <--
    Private C_NumeroLinea() As Double
    Private C_Descrizione() As String
    Private C_Quantita() As Decimal
    Private C_PrezzoUnitario() As Decimal
    Private C_PrezzoTotale() As Decimal
    Private C_AliquotaIVA() As Decimal
    ''' <summary>
    ''' These values are held as text, unlike the Decimal line arrays, so they need converting
    ''' before any arithmetic.
    ''' </summary>
    Private C_ImpRF() As String
    Dim C_RitFisc As Decimal
    Dim C_AliqRF As Decimal
    Dim C_CausRF As String

    Private C_TipoCassa As String
    Private C_AlCassa As Decimal
    Private C_ImportoCassa As Decimal
    Private C_ImponibileCassa As Decimal
    Private C_AliquotaIVACassa As Decimal
    Private C_RitCassa As String

    '--> DATI RIEPILOGO <--
    Private C_AliquotaIVAP() As Decimal
    Private C_ImponibileImporto() As Decimal
    Private C_Imposta() As Decimal
    Private C_EsigibilitaIVA() As String
    Private C_RiferimentoNormativo() As String

    '--> DATI PAGAMENTO <--
    Private C_CondizioniPagamento As String
    Private C_ModalitaPagamento As String
    ''' <summary>
    ''' Date fields hold Date.MinValue until they are assigned.
    ''' </summary>
    Private C_DataScadenzaPagamento As Date
    Private C_ImportoPagamento As Decimal
    Private C_IBAN As String
    Private C_DataTransazione As Date

End Class
