Imports Xunit

''' <summary>
''' Slips in FunzioniBudget: a project's report dates and its accounting end date.
''' </summary>
Public Class SvisteFunzioniBudgetDateProgettoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>CaricaDateReport for a project with two report dates: they fill the first two
    ''' slots and the rest keep the zero date (the loop read past the last row).</summary>
    <Fact>
    Public Sub UnProgettoConDueReportCaricaLeSueDate()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart, IdDateProroga) values (10000661, @p0, 1, 0, 1001, @p1, @p2)", "Orti", New Date(2023, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into datereport (ID, IdData, KindOfReport, Periodo) values (10000661, @p0, 'report', 1)", New Date(2023, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into datereport (ID, IdData, KindOfReport, Periodo) values (10000661, @p0, 'report', 2)", New Date(2024, 12, 31))
        Azienda.Chiama("FunzioniBudget", "CaricaDateReport", 10000661.0)
        Dim giorni = CType(Azienda.Campo("FunzioniBudget", "ArrDate"), Date())
        Assert.Equal({New Date(2023, 12, 31), New Date(2024, 12, 31), Date.FromOADate(0)}, {giorni(1), giorni(2), giorni(3)})
    End Sub

    ''' <summary>F_DateEndContab of a project that ended in 2020 with no postings: its own end
    ''' date, not today.</summary>
    <Fact>
    Public Sub UnProgettoFinitoSenzaRegistrazioniTieneLaSuaFine()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart, IdDateProroga) values (10000662, @p0, 1, 0, 1001, @p1, @p2)", "Pozzi", New Date(2019, 1, 1), New Date(2020, 12, 31))
        Assert.Equal(New Date(2020, 12, 31), CDate(Azienda.Chiama("FunzioniBudget", "F_DateEndContab", 10000662.0)))
    End Sub
End Class
