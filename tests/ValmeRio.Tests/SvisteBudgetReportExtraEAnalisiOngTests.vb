Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the budget report of the extra ledger (Gestione_BudgetReportAndSALExtra)
''' and the NGO cost analysis (Gestione_AnalisiONG): F6 on the other-debts box converted an empty
''' start date, and entering the end date again overwrote the date typed there with 31 December.
''' </summary>
Public Class SvisteBudgetReportExtraEAnalisiOngTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' The project's dates, which the report form reads on loading.
        Azienda.Sql(ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000001", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    ''' <summary>F6 on the other-debts box while the start date is empty does nothing (CDate of the
    ''' empty box threw out of the key handler).</summary>
    <Fact>
    Public Sub F6SugliAltriDebitiSenzaDataInizialeNonFallisce()
        Dim f = Apri("Gestione_BudgetReportAndSALExtra")
        Controllo(f, "DataInizio").Text = ""
        Controllo(f, "DataFine").Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "AltriDebiti"), "OnKeyUp", New KeyEventArgs(Keys.F6)))
        Assert.Equal("", Controllo(f, "DataInizio").Text)
    End Sub

    ''' <summary>An end date typed in the NGO analysis, 30/06/2024, stays when the user enters the
    ''' box again (it was replaced by 31/12 of the start year).</summary>
    <Fact>
    Public Sub LaDataFinaleScrittaRestaRientrandoNelCampo()
        Dim f = Apri("Gestione_AnalisiONG")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "30/06/2024"
        Azienda.Evento(Controllo(f, "DataFine"), "OnEnter", EventArgs.Empty)
        Assert.Equal("30/06/2024", Controllo(f, "DataFine").Text)
    End Sub
End Class
