Imports Xunit

''' <summary>
''' Slips met beside StampaRicevuta.19: ReportProgetti, opened from the SAL form as
''' ReportProgettiTests opens it, sized the report dates for 13 periods while the budget views
''' take 18; a project picked there without a budget kept the previous project's budget table.
''' </summary>
Public Class SvisteReportProgettiStampaBudgetTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>With ReportProgetti open on the project, the budget menu's print (ComBudget22) builds
    ''' StampaBudgetVis with all eighteen report dates, Data0 to Data17, and shows no error.</summary>
    <Fact>
    Public Sub ConIReportApertiLaStampaDelBudgetHaTutteLeDate()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000001", "BudgetRP", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetRP")
        Clic(Apri("Avvio_1"), "Command3")
        Dim budget = Azienda.Maschera("Avvio_budget")
        Scegli(budget, "DcProg1", 10000001)
        Clic(budget, "ComBudget11")
        Clic(Azienda.Maschera("Gestione_BudgetReportAndSALExtra"), "Command27")
        Azienda.Maschera("ReportProgetti")
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Chiama("StampaRicevuta", "StampaBudgetInterims", 10000001.0)))
        Azienda.Sql(Ditta.Db, "select Data0, Data17 from StampaBudgetVis")
    End Sub

    ''' <summary>With ReportProgetti open on the project of budget BudgetSP, picking the Nairobi
    ''' project, which has no budget, its local expenses in total by budget line (Command8) print no
    ''' report (it was built on BudgetSP, the budget of the project picked before).</summary>
    <Fact>
    Public Sub UnProgettoSenzaBudgetNonStampaColBudgetDelPrecedente()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000001", "BudgetSP", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetSP")
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into datereport (id, KindOfReport, periodo, IdData) values (10000002, 'Report', 1, @p0)", New Date(2024, 6, 30))
        ' Command8 reads the state of the project's office.
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = 1")
        IO.File.Delete("C:/coge/Reports/TotaleMovimentiLoco.txt")
        Clic(Apri("Avvio_1"), "Command3")
        Dim budget = Azienda.Maschera("Avvio_budget")
        Scegli(budget, "DcProg1", 10000001)
        Clic(budget, "ComBudget11")
        Clic(Azienda.Maschera("Gestione_BudgetReportAndSALExtra"), "Command27")
        Dim f = Azienda.Maschera("ReportProgetti")
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NoBudget"))}, Azienda.ModaliChiuse(Sub() Scegli(f, "DcProgettoL", 10000002)))
        Scegli(f, "DCInterim", 1S)
        Clic(f, "Command8")
        Assert.False(IO.File.Exists("C:/coge/Reports/TotaleMovimentiLoco.txt"))
    End Sub
End Class
