' Keeps shared state for the accounting procedures as public module fields, and builds the T-SQL
' text for the account and contact pick lists. Each builder function overwrites the shared
' variable sql and then returns it. A caller that reads sql after a later builder call therefore
' sees the later text. Quale only swaps the order of account code and name in the displayed
' column. Several queries are a single IF ... ELSE batch, so the server chooses between a narrower
' list and a broader fallback list.
Imports System.Data.SqlClient

Partial Module I_PD_Variabili
    ''' <summary>
    ''' Declared with upper bound 5, so each of these arrays holds six elements, indices 0 through
    ''' 5.
    ''' </summary>
    Public BPLArrOneri(5) As Integer
    Public BPLArrOneriOng(5) As Integer
    Public BPL_iii As Double
    Public PD_Ccassa As Double
    Public BP24Totale As Double
    Public BP24NomeDip As String
    Public PD_ContoSpeseC As Double
    Public C_IPR_Received As Decimal
    Public CNGCParziale As Double
    Public PD_ValoreBanca As Decimal
    Public BTPosStart1 As Double
    Public BTPosDgv1 As Double
    ''' <summary>
    ''' Module fields start at their type defaults (0, False, Nothing, or the minimum Date) and keep
    ''' the last value stored by any caller, so a flag like this stays set until code clears it.
    ''' </summary>
    Public PD_Errore_Dati As Boolean
    Public PD_TipoAnagrafica As Integer
    Public CNGCC_ContoTransfers As Double
    Public CNGCC_Received As Decimal
    Public CNGCC_Transferred As Decimal
    Public CNGCRapporto As Double
    Public BP24_Riga As Double
    Public CNGCDComodo As Date
    Public CNGCImportoCambiato As Double
    Public CNGCParzialeCambiato As Double
    Public CNGCEuro_Cambiato As Double
    Public CNGCParzialeEuroCambiato As Double
    Public FRLC_ContoTransfers As Double
    Public IDC_ContoTransfers As Double
    Public IDLC_ContoTransfers As Double
    Public CNGCC_Bank As Decimal
    Public PD_CInail As Double
    Public PD_IPDC_Irpef0 As Double
    Public PD_IPDC_Irpef1 As Double
    Public PD_IPDC_Irpef2 As Double
    Public PD_IPDC_Irpef3 As Double
    Public PD_IPDC_Irpef4 As Double
    Public PD_CInailE As Double
    Public PD_CInps As Double
    Public PD_CInpsE As Double
    Public PD_Cinvio As Double
    Public PD_CIrpef As Double
    Public PD_Collaboratore As String
    Public PD_CollaboratoreL As String
    Public PD_ContoCp As Double
    Public PD_ContattoCp As Integer
    Public PD_ContoAppoggioD As Double
    Public PD_Contatto As Integer
    Public PD_ContattoD As Double
    Public PD_ContattoC As Double
    Public PD_ContoRicavo As Double
    Public PD_Conto As Double
    Public PD_ContoDiffC As Double
    Public PD_Dcomodo As Date
    Public PD_Descrizione As String
    Public PD_DescrizioneBusta As String
    Public PD_ProgR As Double
    Public PD_ProgRDiv As Double
    Public PD_SedeAmm As Double
    Public PD_SedeAmmDiv As Double
    Public PD_StrDetBusta As String    'Stringa dettaglio busta per salvataggio transfers
    Public PD_Val As Double
    Public PD_ValCr As Double
    Public PD_xRate As Decimal
    Public PD_xRateC As Decimal
    Public PD_IPDC_Irpef5 As Double
    Public PD_IPDC_Irpef6 As Double
    Public PD_IPDC_Irpef7 As Double
    Public PD_SedeCom As Double

    Public PD_SedeComDiv As Double
    Public PD_ContoAppoggio As Double
    Public PD_ContoPrestitiPr As Double
    Public PD_ContoBanca As Double
    Public PD_ContoBancaC As Double
    Public PD_ContoCompensazioni As Double
    Public PD_ContoD As Double
    Public PD_ContoSpese As Integer

    Public PD_BadgeD As String
    Public PD_BadgeC As String
    Public PD_MemorizzaId As Integer
    Public PD_IdPerDett As Double
    Public RAmemorizzaId As Double
    Public PD_ArrIrpef As Double
    Public RipetiFRL As Boolean
    Public RipetiIDH As Boolean
    Public RipetiIDl As Boolean
    Public RipetiThq As Boolean
    Public RipetiBpl As Boolean
    Public RipetiFP As Boolean
    Public RipetiTR As Boolean

    Public IPR_C_Transferred As Decimal
    Public IPR_VBank As Decimal

    Public TLHQC_bank As Decimal
    Public TLHQC_Received As Decimal
    Public TLHQC_Transferred As Decimal
    Public TLHQxRate As Decimal

    Public TONGC_Received As Decimal
    Public TONGC_Transferred As Decimal
    Public TONGC_bank As Decimal
    Public TONGImpCambiato As Double
    Public TONGParCambiato As Double
    Public TONGEuroCambiato As Double
    Public TONGRapporto As Decimal
    Public TONGParziale As Decimal
    Public TONGParziale_TONGEuroCambiato As Double

    Public TRC_ContoTransfers As Double
    Public TRC_Bank As Decimal
    Public TRC_Received As Decimal
    Public TRC_Transferred As Decimal
    Public TRC_Tasso As Decimal

    Public TRPC_ContoTransfers As Double

    Public TCOMC_ContoTransfers As Double
    Public TCOMC_ContoTransfers_C As Double
    Public TCOMC_contoTransitorio As Double
    Public TCOM_VBank As Decimal
    Public TCOMC_Received As Decimal
    Public TCOMC_Transferred As Decimal
    Public TCOMEuro_Cambiato As Double
    Public TCOMImporto_cambiato As Double
    Public TCOMParziale As Double
    Public TCOMParziale_cambiato As Double
    Public TCOMParziale_EuroCambiato As Double
    Public TCOMRapporto As Double

    Public RACC_totale As Decimal
    Public RALCC_totale As Decimal
    Public RACC_TotaleEuro As Decimal

    Public BP24_Stato As Double
    Public BP24_tipoAnafragifa As Double
    Public BP24_Creditore As Double
    Public BP24_SalvaValore As String
    Public FRLNumTrDC As Double
    Public RipetiTABS As Boolean

    Public BPLPercProgetto As Decimal
    Public BPLC_Personalizza As Boolean
    Public BPLC_busta_dettaglio As Double

    Public BP24_Ripeti As Boolean
    Public BPMemorizzaId As Integer
    Public BPQuotaInps As Double
    Public BPQuotaInail As Double
    Public BPLControlli As Integer

    Public BPErrore_Dati As Boolean
    Public BP_idBustaDett As Double
    Public BPLDescrizione_Busta As String
    Public BPLErrore_Dati As Boolean


    'Catturati dopo aver guardato i max idbustadett in tabella
    Public THqHqC_bank As Decimal
    Public THqHqC_Received As Decimal
    Public THqHqC_Transferred As Decimal

    ''' <summary>
    ''' Created once when the module is first used and shared by every caller, so its CommandText,
    ''' Connection and Parameters carry over between uses unless they are reset.
    ''' </summary>
    Public BTCommand As SqlCommand = New SqlCommand
    Private Sub R() 'restituisce la descrizione dell'errore
        On Error GoTo Err_
        Exit Sub
Err_:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns a query that gives IdConto plus a display column NomeConto for bank and cash
    ''' accounts, optionally limited to one seat. Quale 0 puts Contoreport first; any other value,
    ''' including negatives, puts NomeConto first. For example, Contoreport R and NomeConto N give
    ''' "R N" for 0 and "N R" otherwise.
    ''' </summary>
    Public Function StringaBancaLoco(ByVal C_sede As Double, Quale As Integer) As String
        ' And does not short-circuit, so both comparisons are evaluated; if either is false, the
        ' unfiltered list in the Else branch is built instead.
        If C_sede > 0 And Id_SedeGlobale = 1 Then 'Siccome alcune persone hanno anche il c/c banca della sede, allora andiamo a vedere a quale sede appartiene quel conto
            ' The IF runs on the server: a seat with at least one ContiDipendenze row gets only
            ' its own linked accounts, otherwise the SELECT after ELSE runs.
            sql = "IF (Select Count(IdSede) from  ContiDipendenze Where idsede = " & C_sede & ") > 0 "
            sql &= vbCrLf & "Select "
            sql &= vbCrLf & "C.idconto "
            sql &= vbCrLf & ", "
            Select Case Quale
                Case 0
                    sql &= vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                Case Else
                    sql &= vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
            End Select

            sql &= vbCrLf & "  from Conti C INNER join ContiDipendenze CD on C.idconto = Cd.Idconto "
            sql &= vbCrLf & "where "
            sql &= vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%') OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            ' NOT EXISTS drops any account referenced by a TipoAnagrafica row, keeping it out of
            ' the bank list.
            sql &= vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            sql &= vbCrLf & " AND ( Cd.Idsede = " & C_sede & ")"
            ' Only the fallback SELECT has an ORDER BY, so the seat-specific rows come back in
            ' whatever order the server produces.
            sql &= vbCrLf & "ELSE"
            sql &= vbCrLf & "Select "
            sql &= vbCrLf & "C.idconto "
            sql &= vbCrLf & ", "
            Select Case Quale
                Case 0
                    sql &= vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                Case Else
                    sql &= vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
            End Select
            sql &= vbCrLf & "  from Conti C"
            sql &= vbCrLf & " where "
            ' The pattern 'C.IV.%2' only matches IdGruppi ending in the character 2, which is
            ' narrower than the 'C.IV.%' used in the seat branch and in the Else branch below.
            sql &= vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%2')"
            sql &= vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            sql &= vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            sql &= vbCrLf & "Order by NomeConto"
        Else
            ' Used when no positive seat is given or Id_SedeGlobale is not 1; it returns every
            ' matching account with no seat filter.
            sql = "Select "
            sql &= vbCrLf & "C.idconto "
            sql &= vbCrLf & ", "
            Select Case Quale
                Case 0
                    sql &= vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
                Case Else
                    sql &= vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
            End Select
            sql &= vbCrLf & "  from Conti C"
            sql &= vbCrLf & " where "
            sql &= vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%')"
            sql &= vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
            sql &= vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
            sql &= vbCrLf & "Order by NomeConto"
        End If
        ' Assigning to the function name sets the return value; sql also keeps this text
        ' afterward.
        StringaBancaLoco = sql
    End Function

    ''' <summary>
    ''' Builds the same two-column account query as StringaBancaLoco but with no seat logic. Quale
    ''' swaps code and name in the same way.
    ''' </summary>
    Public Function StringaBancaHq(Quale As Integer) As String
        sql = "Select "
        sql &= vbCrLf & "C.idconto "
        sql &= vbCrLf & ", "
        Select Case Quale
            Case 0
                sql &= vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
            Case Else
                sql &= vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
        End Select
        sql &= vbCrLf & "  from Conti C"
        sql &= vbCrLf & " where "
        ' 'C.IV.%.1' only accepts IdGruppi ending in ".1", so fewer accounts match here than with
        ' the plain 'C.IV.%' filter.
        sql &= vbCrLf & " ((C.IdMastro = 3 and IdGruppi like 'C.IV.%.1')"
        sql &= vbCrLf & "  OR (IdGruppi = N'D.03.I'  AND C.IdMastro = 2))"
        sql &= vbCrLf & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = C.IdConto)"
        sql &= vbCrLf & "Order by NomeConto"
        Return sql
    End Function

    ''' <summary>
    ''' Returns a batch that lists contacts as idContatto plus a "NomeSocietà Badge" label, choosing
    ''' on the server between two lists. Callers read the columns by these aliases.
    ''' </summary>
    Public Function StringaPartners() As String
        sql = " IF "
        sql &= vbCrLf & "  (SELECT  COUNT(contatti.IdContatto) AS Expr1"
        sql &= vbCrLf & "  FROM  conti "
        sql &= vbCrLf & "  INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql &= vbCrLf & "  INNER JOIN contatti ON tipoanagrafica.IdTipoAnagrafica = contatti.IdTipoAnagrafica"
        sql &= vbCrLf & "  INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql &= vbCrLf & " "
        ' The count joins contacts through their anagraphic type to the account stored in
        ' TabellaContiUtiliTransfersHq at id 36; any match picks the restricted list.
        sql &= vbCrLf & "  WHERE        (TabellaContiUtiliTransfersHq.id = 36)) > 0"
        sql &= vbCrLf & " Select "
        sql &= vbCrLf & " C.idContatto "
        ' With SQL Server's default settings, a NULL NomeSocietà or Badge makes the whole label
        ' NULL.
        sql &= vbCrLf & " , NomeSocietà + ' ' + Badge as NomeSocietà"
        sql &= vbCrLf & "  FROM  conti "
        sql &= vbCrLf & "  INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql &= vbCrLf & "  INNER JOIN contatti C ON tipoanagrafica.IdTipoAnagrafica = C.IdTipoAnagrafica"
        sql &= vbCrLf & "  INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql &= vbCrLf & "  WHERE        (TabellaContiUtiliTransfersHq.id = 36)"
        sql &= vbCrLf & " order by "
        sql &= vbCrLf & " NomeSocietà + ' ' + Badge "
        ' The fallback lists every contact whose type is none of the four excluded values.
        sql &= vbCrLf & "ELSE"
        sql &= vbCrLf & "SELECT "
        sql &= vbCrLf & " idContatto, "
        sql &= vbCrLf & " NomeSocietà  + ' ' + Badge as nomesocietà"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " contatti AS P "
        ' NOT x = n is unknown for a NULL idtipoanagrafica, so contacts with no type are also left
        ' out.
        sql &= vbCrLf & " where (not idtipoanagrafica = 1 "
        sql &= vbCrLf & "          and not idtipoanagrafica = 8 "
        sql &= vbCrLf & "          and not idtipoanagrafica =17 "
        sql &= vbCrLf & "          and not idtipoanagrafica=18) "
        sql &= vbCrLf & " order by "
        sql &= vbCrLf & " NomeSocietà + ' ' + Badge "
        Return sql
    End Function

    ''' <summary>
    ''' Returns the account list that goes with StringaPartners. It uses the same server-side count
    ''' on TabellaContiUtiliTransfersHq id 36 to pick between the configured account and a fallback
    ''' set.
    ''' </summary>
    Public Function StringaContoPartners(Quale As Integer) As String
        sql = "IF "
        sql &= vbCrLf & " (SELECT  COUNT(contatti.IdContatto) AS Expr1"
        sql &= vbCrLf & " FROM  conti "
        sql &= vbCrLf & " INNER JOIN tipoanagrafica ON conti.IdConto = tipoanagrafica.IDConto"
        sql &= vbCrLf & " INNER JOIN TabellaContiUtiliTransfersHq ON conti.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        sql &= vbCrLf & " INNER JOIN contatti ON tipoanagrafica.IdTipoAnagrafica = contatti.IdTipoAnagrafica"
        sql &= vbCrLf & " WHERE        (TabellaContiUtiliTransfersHq.id = 36)) > 0"
        sql &= vbCrLf & "Select "
        sql &= vbCrLf & "C.idConto "
        sql &= vbCrLf & ", "
        ' Quale only affects this first branch; the fallback always shows NomeConto before
        ' contoreport.
        Select Case Quale
            Case 0
                sql &= vbCrLf & " C.Contoreport + ' '+ C.NomeConto as NomeConto"
            Case Else
                sql &= vbCrLf & " C.NomeConto + ' '+ C.Contoreport as NomeConto"
        End Select
        sql &= vbCrLf & " FROM  conti C "
        sql &= vbCrLf & " INNER JOIN TabellaContiUtiliTransfersHq ON C.IdConto = TabellaContiUtiliTransfersHq.IDConto "
        ' This branch has no ORDER BY, which is harmless when id 36 maps to a single account.
        sql &= vbCrLf & " WHERE        (TabellaContiUtiliTransfersHq.id = 36)"
        sql &= vbCrLf & "ELSE"
        ' The fallback selects accounts by mastro, project and a 'C.II.%' group, with no
        ' TipoAnagrafica exclusion.
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " IdConto "
        sql &= vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
        sql &= vbCrLf & " from conti "
        sql &= vbCrLf & " WHERE  "
        sql &= vbCrLf & " (conti.idmastro = 3"
        sql &= vbCrLf & " and conti.idprogetto = 10000001"
        sql &= vbCrLf & " and conti.IdGruppi  LIKE N'C.II.%'"
        ' Accounts whose contoreport ends in ".0" are left out, so for example "C.II.0" is dropped
        ' and "C.II.1" is kept.
        sql &= vbCrLf & " and not conti.contoreport like '%.0')"
        sql &= vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        Return sql
    End Function

End Module
