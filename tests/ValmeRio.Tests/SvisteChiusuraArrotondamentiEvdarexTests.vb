Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the year-end closing (ChiusurPerFineEs): the euro of a currency residue
''' zeroed on the roundings' page when the month's rate is empty, and the donor share and economic
''' balance of a project's row on the Evdarex closing page.
''' </summary>
Public Class SvisteChiusuraArrotondamentiEvdarexTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Roundings' page (DGAButton1, then DGACommand3 onto the Roma bank): a residue of 0.50
    ''' KES on Nairobi's bank, whose December rate row has no rate, is zeroed with 0.50 euro, as at a
    ''' rate of 1 (the fallback divisor was not scaled, so 50000 euro were posted).</summary>
    <Fact>
    Public Sub UnResiduoInValutaSenzaTassoSiAzzeraAlCambioUno()
        For Each riga In {New Object() {1000D, 0D, 7D, 0D}, New Object() {0D, 999.5D, 0D, 7D}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7401, 1, @p0, @p0, 110, 31, 0, 10000001, 10000002, 1002, @p1, @p2, @p3, @p4, @p5, 2, 2)", New Date(2024, 6, 10), riga(0), riga(1), riga(2), riga(3), "Cambio KES")
        Next
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, NULL)", New Date(2024, 12, 1), New Date(2024, 12, 31))
        Dim f = Apri("ChiusurPerFineEs")
        Scegli(f, "DcProgettoL", 10000002)
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Clic(f, "DGAButton1")
        Azienda.Campo("ChiusurPerFineEsModuliReg", "CP_Conto") = 100.0
        Controllo(f, "DataTransazione").Text = "31/12/2024"
        Controllo(f, "DGADescrizione").Text = "Azzeramento KES"
        Clic(f, "DGACommand3")
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi, europrelievi from partitadoppia where Description = @p0 order by idconto", "Azzeramento KES")
        Assert.Equal({"100:0.50-0.00", "110:0.00-0.50"}, righe.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & "-" & CDec(r(2)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>Evdarex closing page (Button17, for a company named Evdarex): Nairobi's project, with
    ''' 1000 of costs, no budget area, no partner or third-party share and no A.1.1 income, gets a
    ''' donor share of 100 and an economic balance of 1000 (the empty shares made the donor's NULL,
    ''' and the missing A.1.1 sum the balance's, both stored as 0; without a budget area its row
    ''' broke the NOT NULL Cofin and no project was listed). Its donor share edited to 80 in
    ''' the grid leaves the partner 20 and the donor's income 800 (100 - 80 - the empty third-party
    ''' share failed: the partner got 80, and after the edit's mend nothing was recomputed).</summary>
    <Fact>
    Public Sub UnProgettoSenzaQuoteNeRicaviTieneQuotaDonorESaldoEconomico()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7402, 1, @p0, @p0, 110, 31, 10000002, 10000002, 1001, 1000, 0, 1000, 0, @p1, 2, 2)", New Date(2024, 6, 10), "Pompe")
        Dim nome = Azienda.Campo("ApriDbSede", "Nome_Azienda")
        Azienda.Campo("ApriDbSede", "Nome_Azienda") = "EVDAREX"
        Dim f As Form
        Try
            f = Apri("ChiusurPerFineEs")
            Controllo(f, "DataInizio").Text = "01/01/2024"
            Controllo(f, "DataFine").Text = "31/12/2024"
            Clic(f, "Button17")
        Finally
            Azienda.Campo("ApriDbSede", "Nome_Azienda") = nome
        End Try
        Dim tabella = "[ChiusuraFE" & Environment.MachineName.Split("."c)(0) & "]"
        Dim riga = Azienda.Sql(Ditta.Db, "select QuotaDonor, SaldoCEconomico from " & tabella & " where IdProgetto = 10000002").Rows(0)
        Assert.Equal("100 1000", CDec(riga(0)).ToString("0") & " " & CDec(riga(1)).ToString("0"))
        Dim g = CType(Controllo(f, "DataGridChiusuraEvdarex"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells("QuotaDonor")
        g.CurrentCell.Value = 80D
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(g.CurrentCell.ColumnIndex, 0))))
        riga = Azienda.Sql(Ditta.Db, "select P.QuotaOng, C.ProventiDonor from progetti P, " & tabella & " C where P.ID = 10000002 and C.IdProgetto = 10000002").Rows(0)
        Assert.Equal("20 800", CDec(riga(0)).ToString("0") & " " & CDec(riga(1)).ToString("0"))
    End Sub
End Class
