' Declares the state of a Windows Forms form: a panel wired for events, plus private fields of
' Double, Boolean, String, Date, Decimal and array types that keep their values for as long as
' each form instance lives. No field is initialised here, so each one starts at its type's
' default.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' These Double fields start at 0, so a zero cannot be told apart from a value never assigned.
    ''' </summary>
    Dim C_ContattoPag As Double
    Dim C_contoPag As Double

    Dim L_BadgeCol As Boolean
    ''' <summary>
    ''' String fields default to Nothing, not to an empty string.
    ''' </summary>
    Dim C_BadgeO As String
    Dim C_Pagamento As Double
    Dim C_Tipo_Contatto As Double
    Dim C_SedeAn As Double
    Dim C_StatoAn As Double
    ''' <summary>
    ''' These flags start False; the seven from FE_header to FE_Piede each have a matching "Fatto"
    ''' flag further down.
    ''' </summary>
    Dim FE_header As Boolean
    Dim FE_IdInvia As Boolean
    Dim FE_For1 As Boolean
    Dim FE_Cliente As Boolean
    Dim FE_DatiGen As Boolean
    Dim FE_Corpo As Boolean
    Dim FE_Piede As Boolean
    Dim FE_RitFisc As Boolean
    Dim FE_Cassa As Boolean
    ''' <summary>
    ''' Each of these seven flags pairs with the same-prefixed flag above; FE_RitFisc and FE_Cassa
    ''' have no such counterpart.
    ''' </summary>
    Dim FE_headerFatto As Boolean
    Dim FE_IdInviaFatto As Boolean
    Dim FE_For1Fatto As Boolean
    Dim FE_ClienteFatto As Boolean
    Dim FE_DatiGenFatto As Boolean
    Dim FE_CorpoFatto As Boolean
    Dim FE_PiedeFatto As Boolean
    Dim C_Stato As Double
    Dim C_ProgettoR As Double
    Dim C_SedeComp As Double
    Dim C_SedeAmm As Double
    Dim C_Contatto As Double
    Dim C_Conto As Double
    Dim C_Valuta As Double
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
    Dim C_NomeCognome As String
    Dim C_Nome As String
    Dim C_cognome As String
    Dim C_Indirizzo As String
    Dim C_CAP As String
    Dim C_Città As String
    Dim C_StatoOProvincia As String
    Dim C_Nazione As String
    Dim C_IdPaese1 As String
    Dim C_IdCodice As String
    Dim C_TipoDocumento As String
    Dim C_ISOVal As String
    ''' <summary>
    ''' Date fields default to Date.MinValue until assigned.
    ''' </summary>
    Dim C_Data As Date
    Dim C_Numero As String
    ''' <summary>
    ''' Decimal fields start at zero.
    ''' </summary>
    Dim C_ImportoTotaleDocumento As Decimal
    Dim C_Causale As String
    ''' <summary>
    ''' These arrays are declared without a size and stay Nothing until ReDim sizes them; indexing
    ''' one before that throws NullReferenceException.
    ''' </summary>
    Dim C_NumeroLinea() As Double
    Dim C_Descrizione() As String
    Dim C_Quantita() As Decimal
    Dim C_PrezzoUnitario() As Decimal
    Dim C_PrezzoTotale() As Decimal
    Dim C_AliquotaIVA() As Decimal
    Dim C_AliquotaIVAP() As Decimal
    Dim C_ImponibileImporto() As Decimal
    Dim C_Imposta() As Decimal
    Dim C_EsigibilitaIVA() As String
    Dim C_RiferimentoNormativo() As String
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
    Dim C_ContoIrpef As Double
    Dim C_ContoCassa As Double
    Dim C_CondizioniPagamento As String
    Dim C_ModalitaPagamento As String
    Dim C_DataScadenzaPagamento As Date
    Dim C_ImportoPagamento As Decimal
    Dim C_IBAN As String
    Dim C_DataTransazione As Date
End Class
