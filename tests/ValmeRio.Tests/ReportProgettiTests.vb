Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The budget reports form ReportProgetti as the SAL form (Gestione_BudgetReportAndSALExtra, its
''' Reports button) opens it, on project 10000001 with a budget table (Description BudgetRP, which
''' the budget menu names), two interims and staff costs in the extra ledger the SAL form works on:
''' paid in KES in March (100 in the report's currency) and in euro in September (50).
''' </summary>
Public Class ReportProgettiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        Azienda.Sql(db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000001", "BudgetRP", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetRP")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IDTipoConto, IdMastro) values (300, @p0, '01.01.01.1', '01.01.01.1', 10000001, 1, 2)", "Staff")
        Azienda.Sql(db, "insert into BudgetRP (IDConto, ContoReport, Nomeconto, Budgetapproved, Budget_1_1) values (300, '01.01.01.1', @p0, 1000, 500)", "Staff")
        For Each periodo In {New Object() {1, New Date(2024, 6, 30)}, New Object() {2, New Date(2024, 12, 31)}}
            Azienda.Sql(db, "insert into datereport (id, KindOfReport, periodo, IdData) values (10000001, 'Report', @p0, @p1)", periodo)
        Next
        For Each riga In {New Object() {1, 300, 1002, 100, 0, New Date(2024, 3, 10)}, New Object() {1, 110, 1002, 0, 100, New Date(2024, 3, 10)},
                          New Object() {2, 300, 1001, 50, 0, New Date(2024, 9, 5)}, New Object() {2, 100, 1001, 0, 50, New Date(2024, 9, 5)}}
            Azienda.Sql(db, "insert into partitadoppiaextra (NumeroTransazione, IdSede, IDConto, IdValuta, DareRendiconto, AvereRendiconto, DataTransazione, DataReport, IdProgetto, idprogettorendiconto) values (@p0, 1, @p1, @p2, @p3, @p4, @p5, @p5, 10000001, 10000001)", riga)
        Next
    End Sub

    ''' <summary>Budget and Interim (Command4): entering it with no interim date (Enter in the
    ''' currency box) sends the focus back to the interim box; with the second interim picked its
    ''' click builds AAARep from the postings, period by period, relinks it in the print database
    ''' and opens the report.</summary>
    <Fact>
    Public Sub BudgetEInterimCostruisceAAARepEApreIlReport()
        File.Delete("C:/coge/Reports/BudgetAndInterim.txt")
        Clic(Apri("Avvio_1"), "Command3")
        Dim budget = Azienda.Maschera("Avvio_budget")
        Scegli(budget, "DcProg1", 10000001)
        Clic(budget, "ComBudget11")
        Clic(Azienda.Maschera("Gestione_BudgetReportAndSALExtra"), "Command27")
        Dim f = Azienda.Maschera("ReportProgetti")
        Controllo(f, "DCInterim").Text = ""
        Controllo(f, "DataCombo3").Focus()
        Azienda.Evento(Controllo(f, "DataCombo3"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("DCInterim", f.ActiveControl.Name)
        Scegli(f, "DCInterim", 2S)
        Clic(f, "Command4")
        Assert.True(File.Exists("C:/coge/Reports/BudgetAndInterim.txt"))
        Dim r = Azienda.Sql(Ditta.Db, "select BudgetApproved, BudgetRealizzato1, BudgetRealizzato2, BudgetRealizzato from AAARep").Rows(0)
        Assert.Equal("1000 100 50 150", String.Join(" ", r.ItemArray.Select(Function(x) CDec(x).ToString("0"))))
        Dim link = File.ReadAllLines("C:/coge/Files/npw_locale_sql.mdb").Single(Function(l) l.StartsWith("dbo_AAARep" & vbTab))
        Assert.Contains("DATABASE=" & Ditta.Db & ";", link)
    End Sub
End Class
