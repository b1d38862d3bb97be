Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Xunit

''' <summary>
''' Slips in the SEPA credit-transfer file of a payment batch (Tr_PagamentoItalia, as
''' PagamentiEmissione2 writes it) and in the headers and the error check of the UIC rates' query
''' (CambiUICInterroga), on the company of Contabilita with a company record and a supplier.
''' </summary>
Public Class SvisteSepaCambiUicTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from datiazienda").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into datiazienda (Nome, Via, CAP, Città, Provincia, IdStato) values (@p0, @p1, '00184', 'Roma', 'RM', 1)", "Ong Roma", "Via Nazionale 1")
        End If
    End Sub

    ''' <summary>Writes the file of batch numero as PagamentiEmissione2's Emissione does (ApriTesto,
    ''' XMLSepaTesta, RigaCreditoreSepa on the batch's row in rrcdPag, the closing tags,
    ''' ChiudiTesto) and returns its text.</summary>
    Private Function FileSepa(numero As Integer) As String
        Dim percorso = Path.Combine(Path.GetTempPath(), Ditta.Db & "_" & numero & ".xml")
        Dim pag = Azienda.Campo("ModuliUniversali", "rrcdPag")
        CallByName(pag, "Open", CallType.Method, "select * from PagamentiDistintaDefinitiva where NumeroDistinta = " & numero, Azienda.Campo("ModuliUniversali", "cn"), 1, 2)
        Try
            Azienda.ModaliChiuse(Sub()
                                     Azienda.Chiama("GestioneTxt", "ApriTesto", percorso)
                                     Azienda.Chiama("Tr_PagamentoItalia", "XMLSepaTesta", 1, 1250.5D, "SEPA" & numero & ".XML", "SIA12345", "SIA")
                                     Azienda.Chiama("Tr_PagamentoItalia", "RigaCreditoreSepa", 1)
                                     Azienda.Chiama("GestioneTxt", "AggiungiTesto", Space(5) & "</PmtInf>")
                                     Azienda.Chiama("GestioneTxt", "AggiungiTesto", "</CBIPaymentRequest>")
                                     Azienda.Chiama("GestioneTxt", "ChiudiTesto", percorso)
                                 End Sub)
        Finally
            CallByName(pag, "Close", CallType.Method)
        End Try
        Return File.ReadAllText(percorso)
    End Function

    ''' <summary>The file of a SEPA payment of 1250,50 to "Rossi &amp; Figli", with the payee's
    ''' SWIFT, is XML that reads: execution date as an ISO date, the payee's name as given, one
    ''' creditor agent (the declaration, a closing tag, the amount and the agent block were
    ''' malformed, the dates in the Italian format).</summary>
    <Fact>
    Public Sub IlFileSepaDellaDistintaSiLeggeComeXml()
        Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, DataPresentazione, IdProgettoRendiconto, IdSedeCompetenza, PagInEuro, ImportoPagamento, ImportoRitenuta, ImportoPagamentoVal, IdFornitore, IdValuta, IdValutaOr, IdStato, MioIBAN, MioABI, SWIFT, Intestatario, MaxNumFatt, MaxDataFatt, NumeroTransazione, Sepa, Emetti) values (621, @p0, 10000001, 1, 1, 1250.5, 0, 1250.5, 62, 1001, 1001, 1, 'IT60X0542811101000000123456', '05428', 'BCITITMM', @p1, 'F12', @p0, 5, 1, 1)", New Date(2024, 7, 2), "Rossi & Figli")
        Dim xml As New XmlDocument
        xml.LoadXml(FileSepa(621))
        Assert.Equal("2024-07-02", xml.SelectSingleNode("//*[local-name()='ReqdExctnDt']/*[local-name()='Dt']").InnerText)
        Assert.Equal("Rossi & Figli", xml.SelectSingleNode("//*[local-name()='Cdtr']/*[local-name()='Nm']").InnerText)
        Assert.Equal(1, xml.SelectNodes("//*[local-name()='CdtrAgt']").Count)
    End Sub

    ''' <summary>A payment of 20000 abroad whose invoices carry a CVS reason writes that reason in
    ''' its regulatory details (CVS_XML read the batch row, which has none, and wrote nothing).</summary>
    <Fact>
    Public Sub IlPagamentoEsteroScriveLaCausaleCvsDelleFatture()
        Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, DataPresentazione, IdProgettoRendiconto, IdSedeCompetenza, PagInEuro, ImportoPagamento, ImportoRitenuta, ImportoPagamentoVal, IdFornitore, IdValuta, IdValutaOr, IdStato, MioIBAN, MioABI, SWIFT, Intestatario, NumeroTransazione, Sepa, Emetti, Estero) values (622, @p0, 10000001, 1, 1, 20000, 0, 20000, 62, 1001, 1001, 2, 'IT60X0542811101000000123456', '05428', 'UBSWCHZH', @p1, 6, 1, 1, 1)", New Date(2024, 7, 2), "Muller AG")
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, idprogettoRendiconto, IdSedeCompetenza, IdValuta, IdValutaOr, ImportoPagamento, Emetti, Estero, CausCVS, NumCVS, BancaCVS, DataDocCVS, DataDogana, TariffaDog, ImpScaricoCVS, IndDechiarazione, TipoResa, SpeseCif, PaeseBen) values (622, 62, 10000001, 1, 1001, 1001, 20000, 1, 1, 'C7', 'N62', '05428', @p0, @p0, '84713', 20000, 'S', 'F', 150, 'CH')", New Date(2024, 6, 20))
        Assert.Contains("<Inf> Causale Doganale : C7</Inf>", FileSepa(622))
    End Sub

    ''' <summary>The UIC rates' query in English, its check list loaded, heads its columns in
    ''' English (the translation looked for a form name that does not exist and did nothing).</summary>
    <Fact>
    Public Sub LaConsultazioneCambiUicSiTraduce()
        Dim lingua = Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient")
        Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient") = "EN"
        Try
            Dim f = Apri("cambiUicInterroga")
            Azienda.ModaliChiuse(Sub() CType(Controllo(f, "CheckErr"), CheckBox).Checked = True)
            Assert.Equal("Iso Curr", CType(Controllo(f, "DataGrid1"), DataGridView).Columns(1).HeaderText)
        Finally
            Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient") = lingua
        End Try
    End Sub

    ''' <summary>The UIC rates' query with KES chosen and the error check ticked, KES having two
    ''' rates from 1 March and USD a period overlapping its March: only the two KES rows are listed
    ''' (the USD overlap was listed too, whatever the currency chosen).</summary>
    <Fact>
    Public Sub IlControlloDeiCambiUicTieneLaValutaScelta()
        Azienda.Sql(Ditta.Db, "delete from CambiUic")
        For Each r In {New Object() {"KES", 1, 31, 130}, New Object() {"KES", 1, 31, 131}, New Object() {"USD", 1, 31, 0.9}, New Object() {"USD", 15, 14, 0.91}}
            Azienda.Sql(Ditta.Db, "insert into CambiUic (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, @p3)", r(0), New Date(2024, 3, CInt(r(1))), New Date(2024, If(CInt(r(1)) = 1, 3, 4), CInt(r(2))), r(3))
        Next
        Dim f = Apri("CambiUICInterroga")
        Scegli(f, "DCValute", "KES")
        Azienda.ModaliChiuse(Sub() CType(Controllo(f, "CheckErr"), CheckBox).Checked = True)
        Assert.Equal({"KES", "KES"}, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("IsoValuta").Value)))
    End Sub
End Class
