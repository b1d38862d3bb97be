' Holds shared state for the rest of the program, declared as public module fields so any caller
' can read or write it between steps, plus functions that build T-SQL query text for lookup lists
' of accounts and partners. Each builder assigns its text to the shared sql variable and then
' returns it, so calling any of them overwrites whatever query sql held before. The fields keep
' their values across calls until something resets them. Numeric fields start at zero, Booleans at
' False, strings at Nothing and dates at the default Date value.
Partial Module I_PD_Variabili

    ''' <summary>
    ''' One SqlCommand is created when the module is first used and shared by every caller, so its
    ''' CommandText, parameters and connection persist between uses unless a caller resets them.
    ''' </summary>
    Public BTCommand As New SqlClient.SqlCommand
    Public BP24Totale As Double
    Public BP24NomeDip As String
    Public BP24_Riga As Double

    Public BP24_SalvaValore As String
    Public BP24_Creditore As Double
    Public BP24_tipoAnafragifa As Double
    Public BP24_Stato As Double
    Public BP_idBustaDett As Double
    Public BPErrore_Dati As Boolean

    Public BPL_iii As Double
    Public BPLC_busta_dettaglio As Double

    Public BPLC_Personalizza As Boolean
    Public BPLControlli As Integer

    Public BPLDescrizione_Busta As String
    Public BPLErrore_Dati As Boolean

    Public BPLPercProgetto As Decimal
    Public BPMemorizzaId As Integer

    ''' <summary>
    ''' Both names are declared on one line and both are Double; the same holds for the pair on the
    ''' next line.
    ''' </summary>
    Public BPQuotaInail, BPQuotaInps As Double
    Public BTPosDgv1, BTPosStart1 As Double
    Public C_IPR_Received As Decimal

    Public CNGCC_Bank As Decimal
    Public CNGCC_ContoTransfers As Double
    Public CNGCC_Received As Decimal
    Public CNGCC_Transferred As Decimal
    Public CNGCDComodo As Date
    Public CNGCEuro_Cambiato As Double
    Public CNGCImportoCambiato As Double
    Public CNGCParziale As Double
    Public CNGCParzialeCambiato As Double
    Public CNGCParzialeEuroCambiato As Double
    Public CNGCRapporto As Double
    Public FRLC_ContoTransfers As Double
    Public FRLNumTrDC As Double
    Public PD_ContoAppoggio As Double
    Public IDC_ContoTransfers As Double
    Public IDLC_ContoTransfers As Double
    Public IPR_C_Transferred As Decimal
    Public IPR_VBank As Decimal

    Public PD_BadgeC As String
    Public PD_BadgeD As String
    Public PD_Ccassa As Double
    Public PD_CInail As Double
    Public PD_CInailE As Double
    Public PD_CInps As Double
    Public PD_CInpsE As Double
    Public PD_Cinvio As Double
    Public PD_CIrpef As Double
    Public PD_Collaboratore As String
    Public PD_CollaboratoreL As String
    Public PD_Contatto As Integer
    Public PD_ContattoCp As Integer


    Public PD_ContattoC As Double
    Public PD_ContattoD As Double
    Public PD_ContoRicavo As Double
    Public PD_ContoPrestitiPr As Double
    Public PD_Conto As Double
    Public PD_ContoCp As Double
    Public PD_ContoAppoggioD As Double
    Public PD_ContoBanca As Double
    Public PD_ContoBancaC As Double
    Public PD_ContoCompensazioni As Double
    Public PD_ContoD As Double
    Public PD_ContoDiffC As Double

    Public PD_ContoSpese As Integer
    Public PD_ContoSpeseC As Double
    Public PD_Dcomodo As Date
    Public PD_Descrizione As String
    Public PD_DescrizioneBusta As String
    Public PD_IPDC_Irpef0 As Double
    Public PD_IPDC_Irpef1 As Double
    Public PD_IPDC_Irpef2 As Double
    Public PD_IPDC_Irpef3 As Double
    Public PD_IPDC_Irpef4 As Double
    Public PD_IPDC_Irpef5 As Double
    Public PD_IPDC_Irpef6 As Double
    Public PD_IPDC_Irpef7 As Double
    Public PD_ProgR As Double
    Public TRPC_ContoTransfers As Double
    Public PD_ProgRDiv As Double
    Public PD_SedeAmm As Double
    Public PD_SedeAmmDiv As Double
    Public PD_SedeCom As Double
    Public PD_SedeComDiv As Double
    Public TCOMC_ContoTransfers As Double
    Public TCOMC_ContoTransfers_C As Double
    Public TCOMC_contoTransitorio As Double

    Public PD_StrDetBusta As String

    Public PD_TipoAnagrafica As Integer

    Public PD_Val As Double
    Public PD_ValCr As Double
    Public PD_ValoreBanca As Decimal

    Public PD_xRate As Decimal
    Public PD_xRateC As Decimal
    Public RACC_totale As Decimal
    Public RALCC_totale As Decimal

    Public RACC_TotaleEuro As Decimal
    Public RAmemorizzaId As Double
    ''' <summary>
    ''' These Ripeti flags are plain shared Booleans that start False and stay as the last caller
    ''' left them.
    ''' </summary>
    Public RipetiBpl As Boolean
    Public RipetiFP As Boolean
    Public RipetiIDH As Boolean
    Public RipetiIDl As Boolean
    Public RipetiTR As Boolean
    Public RipetiFRL As Boolean
    Public RipetiThq As Boolean
    Public RipetiTABS As Boolean
    Public BP24_Ripeti As Boolean
    Public TCOM_VBank As Decimal

    Public TCOMC_Received As Decimal
    Public TCOMC_Transferred As Decimal
    Public TCOMEuro_Cambiato As Double
    Public TCOMImporto_cambiato As Double
    Public TCOMParziale As Double
    Public TCOMParziale_cambiato As Double
    Public TCOMParziale_EuroCambiato As Double
    Public TCOMRapporto As Double
    Public THqHqC_bank As Decimal
    Public THqHqC_Received As Decimal
    Public THqHqC_Transferred As Decimal
    Public TLHQC_bank As Decimal
    Public TLHQC_Received As Decimal
    Public TLHQC_Transferred As Decimal
    Public TLHQxRate As Decimal
    Public TONGC_bank As Decimal
    Public TONGC_Received As Decimal
    Public TONGC_Transferred As Decimal
    Public TONGEuroCambiato As Double
    Public TONGImpCambiato As Double
    Public TONGParCambiato As Double
    Public TONGParziale As Decimal
    Public TONGParziale_TONGEuroCambiato As Double
    Public TONGRapporto As Decimal
    Public TRC_Bank As Decimal
    Public TRC_ContoTransfers As Double
    Public TRC_Received As Decimal
    Public TRC_Tasso As Decimal
    Public TRC_Transferred As Decimal
    Public PD_MemorizzaId As Integer
    Public PD_Errore_Dati As Boolean

    Public PD_IdPerDett As Double
    Public PD_ArrIrpef As Double
    ''' <summary>
    ''' An upper bound of 5 gives each array six elements, indexed 0 through 5.
    ''' </summary>
    Public BPLArrOneri(5) As Integer
    Public BPLArrOneriOng(5) As Integer

    ''' <summary>
    ''' The error handler shows the error text, passes the current sql text to SalvaInTxtComando,
    ''' and then resumes at the statement after the one that failed.
    ''' </summary>
    Private Sub R()

        On Error GoTo Err_

' With no error, execution reaches this label and leaves before the handler.
Exit_:
        Exit Sub

Err_:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns a query yielding idconto and a display label NomeConto. Quale 0 puts Contoreport
    ''' before NomeConto; any other value puts NomeConto first.
    ''' </summary>
    Public Function StringaBancaLoco(ByVal C_sede As Double, ByVal Quale As Integer) As String
        ' The sede-specific batch is built only when C_sede is positive and Id_SedeGlobale is 1.
        ' Otherwise the plain list in the Else part is used, for example C_sede = 0 always takes
        ' it.
        If C_sede > 0 And Id_SedeGlobale = 1 Then
            ' The result is one T-SQL IF...ELSE batch: SQL Server picks the branch at run time
            ' according to whether the sede has rows in ContiDipendenze.
            sql = "IF (Select Count(IdSede) from  ContiDipendenze Where idsede = " & C_sede & ") > 0 "
            sql = sql & vbCrLf & "Select "
            sql = sql & vbCrLf & "C.idconto "
            sql = sql & vbCrLf & ", "
            ' For Quale 0 the GoTo skips the default label line. Every other value falls out of
            ' the empty Case Else and appends the NomeConto-first label instead, so exactly one
            ' label expression is added.
            Select Case Quale
                Case 0
                    sql = sql & vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                    GoTo Altrimenti
                Case Else
            End Select
            sql = sql & vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
Altrimenti:
            sql = sql & vbCrLf & "  from Conti C INNER join ContiDipendenze CD on C.idconto = Cd.Idconto "
            sql = sql & vbCrLf & "where "
            ' Accounts qualify when they are in mastro 3 with IdGruppi starting 'C.IV.', or in
            ' mastro 2 with IdGruppi exactly 'D.03.I'.
            sql = sql & vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%') OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            ' Accounts linked to any TipoAnagrafica row are excluded.
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            ' In this branch only accounts tied to the given sede through ContiDipendenze are
            ' kept.
            sql = sql & vbCrLf & " AND ( Cd.Idsede = " & C_sede & ")"
            ' The ELSE branch runs when the sede has no ContiDipendenze rows and lists accounts
            ' with no sede filter.
            sql = sql & vbCrLf & "ELSE"
            sql = sql & vbCrLf & "Select "
            sql = sql & vbCrLf & "C.idconto "
            sql = sql & vbCrLf & ", "
            Select Case Quale
                Case 0
                    sql = sql & vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                    GoTo Altrimenti1
                Case Else
            End Select
            sql = sql & vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
Altrimenti1:
            sql = sql & vbCrLf & "  from Conti C"
            sql = sql & vbCrLf & " where "
            ' Here the LIKE pattern 'C.IV.%2' also requires IdGruppi to end in 2, unlike the
            ' 'C.IV.%' used in the other two query shapes.
            sql = sql & vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%2')"
            sql = sql & vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            sql = sql & vbCrLf & "Order by NomeConto"
        Else
            sql = "Select "
            sql = sql & vbCrLf & "C.idconto "
            sql = sql & vbCrLf & ", "
            Select Case Quale
                Case 0
                    sql = sql & vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                    GoTo Altrimenti2
                Case Else
            End Select
            sql = sql & vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
Altrimenti2:
            sql = sql & vbCrLf & "  from Conti C"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%')"
            sql = sql & vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            sql = sql & vbCrLf & "Order by NomeConto"
        End If

        Return sql
    End Function
    ''' <summary>
    ''' Builds the same kind of account list as StringaBancaLoco's plain form, with the label order
    ''' chosen by Quale in the same way.
    ''' </summary>
    Public Function StringaBancaHq(ByVal Quale As Integer) As String
        sql = "Select "
        sql = sql & vbCrLf & "C.idconto "
        sql = sql & vbCrLf & ", "
        Select Case Quale
            Case 0
                sql = sql & vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                GoTo Altrimenti
            Case Else
        End Select
        sql = sql & vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
Altrimenti:
        sql = sql & vbCrLf & "  from Conti C"
        sql = sql & vbCrLf & " where "
        ' The pattern 'C.IV.%.1' keeps only mastro-3 codes under C.IV. that end in '.1'. The
        ' D.03.I accounts are still included.
        sql = sql & vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%.1')"
        sql = sql & vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
        sql = sql & vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
        sql = sql & vbCrLf & "Order by NomeConto"
        Return sql
    End Function
    ''' <summary>
    ''' Returns an IF...ELSE batch listing contacts as idContatto and a label built from NomeSocietà
    ''' and Badge. Under SQL Server's default null handling, the label is NULL when either part is
    ''' NULL.
    ''' </summary>
    Public Function StringaPartners() As String

        ' The test counts contacts whose TipoAnagrafica account appears in
        ' TabellaContiUtiliTransfersHq with id 36. Any count above zero selects the first list.
        sql = " IF "
        sql = sql & vbCrLf & "  (SELECT  COUNT(contatti.IdContatto) AS Expr1"
        sql = sql & vbCrLf & "  FROM  conti "
        sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql = sql & vbCrLf & "  INNER JOIN contatti ON tipoanagrafica.IdTipoAnagrafica = contatti.IdTipoAnagrafica"
        sql = sql & vbCrLf & "  INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & "  WHERE        (TabellaContiUtiliTransfersHq.id = 36)) > 0"

        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & " C.idContatto "
        sql = sql & vbCrLf & " , NomeSocietà + ' ' + Badge as NomeSocietà"
        sql = sql & vbCrLf & "  FROM  conti "
        sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql = sql & vbCrLf & "  INNER JOIN contatti C ON tipoanagrafica.IdTipoAnagrafica = C.IdTipoAnagrafica"
        sql = sql & vbCrLf & "  INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql = sql & vbCrLf & "  WHERE        (TabellaContiUtiliTransfersHq.id = 36)"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge "
        ' When no such contact exists, every contact is listed except those with idtipoanagrafica
        ' 1, 8, 17 or 18.
        sql = sql & vbCrLf & "ELSE"

        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " idContatto, "
        sql = sql & vbCrLf & " NomeSocietà  + ' ' + Badge as nomesocietà"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " contatti AS P "
        sql = sql & vbCrLf & " where (not idtipoanagrafica = 1 "
        sql = sql & vbCrLf & "          and not idtipoanagrafica = 8 "
        sql = sql & vbCrLf & "          and not idtipoanagrafica =17 "
        sql = sql & vbCrLf & "          and not idtipoanagrafica=18) "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge "
        Return sql
    End Function
    ''' <summary>
    ''' Uses the same id-36 existence test as StringaPartners, but returns accounts (IdConto,
    ''' NomeConto) rather than contacts.
    ''' </summary>
    Public Function StringaContoPartners(Quale As Integer) As String

        sql = "IF "
        sql = sql & vbCrLf & " (SELECT  COUNT(contatti.IdContatto) AS Expr1"
        sql = sql & vbCrLf & " FROM  conti "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql = sql & vbCrLf & " INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql = sql & vbCrLf & " INNER JOIN contatti ON tipoanagrafica.IdTipoAnagrafica = contatti.IdTipoAnagrafica"
        sql = sql & vbCrLf & " WHERE        (TabellaContiUtiliTransfersHq.id = 36)) > 0"


        ' This branch lists only the accounts registered in TabellaContiUtiliTransfersHq under id
        ' 36. Quale selects the label order as in the other builders.
        sql = sql & vbCrLf & "Select "
        sql = sql & vbCrLf & "C.idConto "
        sql = sql & vbCrLf & ", "
        Select Case Quale
            Case 0
                sql = sql & vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                GoTo Altrimenti
            Case Else
        End Select
        sql = sql & vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
Altrimenti:
        sql = sql & vbCrLf & " FROM  conti C "
        sql = sql & vbCrLf & " INNER JOIN TabellaContiUtiliTransfersHq ON C.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql = sql & vbCrLf & " WHERE        (TabellaContiUtiliTransfersHq.id = 36)"

        ' The ELSE branch ignores Quale and always labels NomeConto before contoreport.
        sql = sql & vbCrLf & "ELSE"

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IdConto "
        sql = sql & vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " WHERE  "
        sql = sql & vbCrLf & " (conti.idmastro = 3"
        ' The fallback is limited to mastro 3 accounts of project 10000001 whose IdGruppi starts
        ' with 'C.II.'.
        sql = sql & vbCrLf & " and conti.idprogetto = 10000001"
        sql = sql & vbCrLf & " and conti.IdGruppi  LIKE N'C.II.%'"
        ' The fallback also drops accounts whose contoreport ends in '.0'.
        sql = sql & vbCrLf & " and not conti.contoreport like '%.0')"
        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        Return sql
    End Function
End Module
