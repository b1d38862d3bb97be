Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the customers' statement (Scegli_Fatture, EstrattiContiBis): the view the
''' statement reads was built only once, and kept the period of its first run.
''' </summary>
Public Class SvisteEstrattoContoClientiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The statement of customer 761 (Scegli_Fatture as the schedule's hub opens it,
    ''' Id_Scelta 21) printed for the first quarter and then for the second: the view
    ''' EstrattoContoScadenzeClienti carries the second run's period (it was not rebuilt, and kept
    ''' the first quarter's dates).</summary>
    <Fact>
    Public Sub LEstrattoContoClientiPrendeIlPeriodoDiOgniStampa()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica, mnemo) values (761, @p0, 'C761', 1, @p0)", "Cliente Sole")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7601, 1, @p0, @p0, 100, 31, 761, 10000001, 10000001, 1001, 100, 0, 100, 0, @p1, 1, 1)", New Date(2024, 2, 10), "Incasso Sole")
        Azienda.Sql(Ditta.Db, "insert into ClientiRateIncassi (IdRata, IdFornitore, DataPagato, ImportoPagato) values (0, 761, @p0, 100)", New Date(2024, 2, 10))
        Azienda.Campo("VariabiliComuni", "Id_Scelta") = 21
        Dim f = Apri("Scegli_Fatture")
        Scegli(f, "DCContatti", 761)
        For Each periodo In {New String() {"01/01/2024", "31/03/2024"}, New String() {"01/04/2024", "30/06/2024"}}
            Controllo(f, "Datainizio").Text = periodo(0)
            Controllo(f, "Datafine").Text = periodo(1)
            Clic(f, "Command1")
        Next
        Dim v = Azienda.Sql(Ditta.Db, "select DataInizio, DataFine from EstrattoContoScadenzeClienti where IdFornitore = 761")
        Assert.Equal({New Date(2024, 4, 1)}, v.Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0))).Distinct())
        Assert.Equal({New Date(2024, 6, 30)}, v.Rows.Cast(Of DataRow).Select(Function(r) CDate(r(1))).Distinct())
    End Sub
End Class
