Imports Xunit

''' <summary>
''' Slips in the amounts of the budget report by periods (QueryMae): the spent and committed
''' amounts of an account leave out the transactions that touch the opening or closing accounts.
''' </summary>
Public Class SvisteQueryMaeTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>F_BudgetImpUn and F_BudgetRealUn of the first period (January to March 2024) leave
    ''' out a transaction that posts to the balance-sheet closing account (row 5 of
    ''' TabellaContiUtili): committed 40 of April and spent 5 of February (the economic closing
    ''' account was tested twice, so the 100 and the 70 of the closing transactions counted).</summary>
    <Fact>
    Public Sub LaChiusuraPatrimonialeNonEntraNelBudget()
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)"
        Azienda.Sql(Ditta.Db, Conto, 96301, "Spese di viaggio", "B.96301", 1)
        For Each utile In {New Object() {1, 96304, "Apertura"}, New Object() {2, 96303, "Chiusura economica"}, New Object() {5, 96302, "Chiusura patrimoniale"}}
            Azienda.Sql(Ditta.Db, Conto, utile(1), utile(2), "Z." & CStr(utile(1)), 2)
            Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id = @p0", utile(0))
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, IDConto, Description) values (@p0, @p1, @p2)", utile(0), utile(1), utile(2))
        Next
        ' Each transaction: the travel cost and its other side, the closing account or the bank.
        For Each t In {New Object() {96301, New Date(2024, 4, 10), 100, 96302}, New Object() {96302, New Date(2024, 4, 10), 40, 100},
                       New Object() {96303, New Date(2024, 2, 15), 70, 96302}, New Object() {96304, New Date(2024, 2, 15), 5, 100}}
            For Each riga In {New Object() {96301, t(2), 0}, New Object() {t(3), 0, t(2)}}
                Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto) values (@p0, 1, @p1, @p1, @p2, 52, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p3, @p4)", t(0), t(1), riga(0), riga(1), riga(2))
            Next
        Next
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Dim periodi() As Date = {New Date(2024, 1, 1), New Date(2024, 3, 31)}
        Assert.Equal(40.0, CDbl(Azienda.Chiama("QueryMae", "F_BudgetImpUn", 96301.0, 0, periodi, False)))
        Assert.Equal(5.0, CDbl(Azienda.Chiama("QueryMae", "F_BudgetRealUn", 96301.0, 0, periodi, False)))
    End Sub
End Class
