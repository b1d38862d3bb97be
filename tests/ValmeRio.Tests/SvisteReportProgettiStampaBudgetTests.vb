Imports Xunit

''' <summary>
''' Slip met beside StampaRicevuta.19: ReportProgetti, opened from the SAL form as
''' ReportProgettiTests opens it, sized the report dates for 13 periods while the budget views
''' take 18.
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
End Class
