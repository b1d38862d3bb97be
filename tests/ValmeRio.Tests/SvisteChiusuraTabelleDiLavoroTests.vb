Imports System.Data
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the year-end closing (ChiusurPerFineEs): the project credits' work table
''' (CaricaChiusureCPr_Cr), whose rows per office each summed every office, the NGO costs' work
''' table (CaricaChiusureCaONG), which left out a cost account with no euro balance, and the
''' project report's view (StampaBilancioProgettoValutaReport), which merged equal rows.
''' </summary>
Public Class SvisteChiusuraTabelleDiLavoroTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A line of the Nairobi project (10000002), booked on the NGO (10000001) unless said,
    ''' in KES on 10 June 2024.</summary>
    Private Sub Riga(numero As Integer, conto As Integer, sede As Integer, euro As Decimal, dareRendiconto As Decimal, Optional progetto As Integer = 10000001)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, IsoValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 52, @p7, 10000002, 1002, 'KES', @p3, 0, @p3, 0, @p4, 0, @p5, @p6, @p6)",
                    numero, New Date(2024, 6, 10), conto, euro, dareRendiconto, "Movimento", sede, progetto)
    End Sub

    Private Shared Function Tabella(nome As String) As String
        Return "[" & nome & Environment.MachineName.Split("."c)(0) & "]"
    End Function

    Private Shared Function Pagina(bottone As String) As Form
        Dim f = Apri("ChiusurPerFineEs")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DcProgettoL", 10000002)
        Clic(f, bottone)
        Return f
    End Function

    ''' <summary>Project credits' page (Button32): a donor credit of 100 euro booked in each of two
    ''' offices gives each office's row 100 (each row summed both offices, 200).</summary>
    <Fact>
    Public Sub ICreditiDelProgettoSiSommanoPerSede()
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 3")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (3, 7401, @p0)", "Crediti donor")
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id = 16")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 7409, @p0)", "Transitorio patrimoniale")
        Riga(7401, 7401, 1, 100, 0)
        Riga(7402, 7401, 2, 100, 0)
        Pagina("Button32")
        Dim righe = Azienda.Sql(Ditta.Db, "select IdSedeCompetenza, SaldoCrItaliaE from " & Tabella("ChiusuraProvACr") & " order by IdSedeCompetenza")
        Assert.Equal({"1:100", "2:100"}, righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CDec(r(1)).ToString("0")))
    End Sub

    ''' <summary>NGO costs' page (Button36): a cost account with 200 on the report currency and no
    ''' euro balance gets its row, with SaldoOneri 200 (only a nonzero euro balance kept a
    ''' row).</summary>
    <Fact>
    Public Sub UnCostoSenzaSaldoInEuroEntraNellaChiusura()
        Azienda.Sql(Ditta.Db, "insert into TabellaContiSpesoSede (idConto, Sel) values (7403, 1)")
        Riga(7403, 7403, 2, 0, 200)
        Pagina("Button36")
        Dim righe = Azienda.Sql(Ditta.Db, "select SaldoOneri from " & Tabella("ChiusuraCaONG") & " where IdContoOneri = 7403")
        Assert.Equal({"200"}, righe.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0")))
    End Sub

    ''' <summary>Project report (Button44) of the Nairobi project: a cost of 300 on the project and
    ''' an equal one on the NGO, both of the project, give the view 600 (its UNION merged the two
    ''' equal rows, and one cost was lost).</summary>
    <Fact>
    Public Sub DueCostiUgualiDelReportDiProgettoRestanoDue()
        Azienda.Sql(Ditta.Db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 4, 2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 4)", "Expenditures")
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (7404, 'B.74', @p0, 'C', 4)", "Materiali 74")
        Azienda.Sql(Ditta.Db, "insert into GruppiCogeRiclCee (IDMacroContiCoge, IdCodice) values (4, 'B.74')")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7404, @p0, 'B.74.1', 'B.74.1', 10000001, 7404, 'B.74', 4, 1)", "Materiali 74")
        Azienda.Sql(Ditta.Db, "delete from AreaBilProgetti where IdProgetto = 10000002")
        Riga(7404, 7404, 2, 300, 300, 10000002)
        Riga(7405, 7404, 2, 300, 300)
        Pagina("Button44")
        Assert.Equal(600D, CDec(Azienda.Sql(Ditta.Db, "select sum(Saldo) from EstrazioneBilancioProgetto where IdGruppi = 'B.74'").Rows(0)(0)))
    End Sub
End Class
