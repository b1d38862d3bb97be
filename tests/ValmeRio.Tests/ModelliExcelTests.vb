Imports System.Windows.Forms
Imports Xunit

''' <summary>The exports that fill a template of C:\coge\Files and save it as a workbook of the
''' user's.</summary>
Public Class ModelliExcelTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The trial balance by account with its counterparts (Avvia_Bilanci, Button1) on a
    ''' service of 500 paid from the bank: the CAccount sheet holds each account group's balance, the
    ''' TBalance sheet the project's costs, in the workbook saved as ListByAccount_CAcc_.</summary>
    <Fact>
    Public Sub BilancioPerContoScriveSaldiEProgetti()
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (61, 'B.7', @p0, 'C', 1)", "Servizi")
        Azienda.Sql(Ditta.Db, "update gruppicoge set BudgetItem = IdGruppi, Dettagli = Gruppi")
        Azienda.Sql(Ditta.Db, "insert into GruppiCogeRiclCee (IDMacroContiCoge, IdCodice) select IDMacro, IdGruppi from gruppicoge where IDGruppo in (31, 61)")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 61, 'B.7', 4, 1)", "Manutenzioni")
        For Each riga In {New Object() {100, 31, 0, 500}, New Object() {400, 61, 500, 0}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (950, 1, @p0, @p0, @p1, @p2, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)", New Date(2024, 4, 10), riga(0), riga(1), riga(2), riga(3), "Manutenzione")
        Next
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Dim cartella = Salvando(Sub() Clic(f, "Button1"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "ListByAccount_CAcc_*.xlsx").Single())
            Dim servizi = libro.Worksheet("CAccount").Column(2).CellsUsed().First(Function(c) c.GetString() = "B.7")
            Assert.Equal(500.0, servizi.CellRight(4).GetDouble())
            Dim progetto = libro.Worksheet("TBalance").Column(1).CellsUsed().Single(Function(c) c.GetString() = "ONG")
            Assert.Equal(500.0, progetto.CellRight().GetDouble())
        End Using
    End Sub

    ''' <summary>The transfers' ledger by currency and office (Movimenti_mastri_trasf, Command6) on the
    ''' project's two transfers of funds: each lands on MovimentiConti in the column group of its
    ''' office, in the workbook saved under the form's name.</summary>
    <Fact>
    Public Sub MastriTrasferimentiScriveIMovimentiPerSede()
        For Each riga In {New Object() {200, 52, 0, 1000, 1}, New Object() {100, 31, 1000, 0, 1}, New Object() {200, 52, 0, 300, 2}, New Object() {110, 31, 300, 0, 2}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (960, 1, @p0, @p0, @p1, @p2, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, @p6, @p6)", New Date(2024, 4, 12), riga(0), riga(1), riga(2), riga(3), "Invio fondi", riga(4))
        Next
        Dim f = Apri("Movimenti_mastri_trasf")
        Scegli(f, "DataCombo1", 10000001)
        Dim cartella = Salvando(Sub() Clic(f, "Command6"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "Movimenti_mastri_trasf.xlsx"))
            Dim foglio = libro.Worksheet("MovimentiConti")
            Assert.Equal({"Roma", "Nairobi"}, {foglio.Cell("J4").GetString(), foglio.Cell("M4").GetString()})
            Assert.Equal({1000.0, 300.0}, {foglio.Cell("J8").GetDouble(), foglio.Cell("M9").GetDouble()})
        End Using
    End Sub
End Class
