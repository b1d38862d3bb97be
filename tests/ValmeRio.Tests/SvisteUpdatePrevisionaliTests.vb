Imports Xunit

''' <summary>
''' Slips in the forecast updates (UpdatePrevisionali), on the company of Contabilita
''' with the NGO project 10000001 and the branch project 10000002.
''' </summary>
Public Class SvisteUpdatePrevisionaliTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Function Riga(progetto As Integer, anno As Integer, conto As Integer, risorsa As Integer) As DataRow
        Return Assert.Single(Azienda.Sql(Ditta.Db, "select * from PrevisionaleAnno where IdProposta = @p0 and ANNO = @p1 and IdConto = @p2 and IdRisorsa = @p3", progetto, anno, conto, risorsa).Rows)
    End Function

    ''' <summary>UpdateArrotPrev: a leftover of 5 (budget 1000, January 395, June 600) of a project
    ''' ending in June is added to June, which then holds 605 (June's 600 was cleared and only the 5
    ''' was put back).</summary>
    <Fact>
    Public Sub IlRestoSiAggiungeAlMeseDiFineProgetto()
        Azienda.Sql(Ditta.Db, "update progetti set IdDateProroga = @p0 where ID = 10000002", New Date(2035, 6, 30))
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, ANNO, IdConto, IdValuta, Budget, Mese1, Mese6, IdRisorsa, idsedecompetenza) values (10000002, 2035, 100, 1001, 1000, 395, 600, 1, 2)")
        Azienda.Chiama("UpdatePrevisionali", "UpdateArrotPrev", 10000002.0)
        Dim r = Riga(10000002, 2035, 100, 1)
        Assert.Equal(605D, CDec(r("Mese6")))
        Assert.Equal(395D, CDec(r("Mese1")))
    End Sub

    ''' <summary>UpdateBudgetPrevRemoved: an account whose only row is for resource 2 gets its
    ''' account budget 500, while another account of the year has a resource 1 row (the subquery
    ''' took the lowest resource of the whole table, 1, so the account got no budget).</summary>
    <Fact>
    Public Sub OgniContoPrendeIlSuoBudgetSullaSuaRisorsaMinima()
        Azienda.Sql(Ditta.Db, "update conti set FirstBudget = 300, Revisions = 0 where IdConto = 100")
        Azienda.Sql(Ditta.Db, "update conti set FirstBudget = 500, Revisions = 0 where IdConto = 110")
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, ANNO, IdConto, IdValuta, IdRisorsa, idsedecompetenza) values (10000001, 2036, 100, 1001, 1, 1)")
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, ANNO, IdConto, IdValuta, IdRisorsa, idsedecompetenza) values (10000001, 2036, 110, 1001, 2, 1)")
        Azienda.Chiama("UpdatePrevisionali", "UpdateBudgetPrevRemoved", 10000001.0)
        Assert.Equal(300D, CDec(Riga(10000001, 2036, 100, 1)("Budget")))
        Assert.Equal(500D, CDec(Riga(10000001, 2036, 110, 2)("Budget")))
    End Sub

    ''' <summary>CaricaSpesoRendiconto: a shilling row of the branch project with no report date, read
    ''' after a row of 15 March (rate 125), is converted at the rate for no date, 1, as the first
    ''' row would be: 1000 stays 1000 while the dated 1000 gives 8 (the null date was not
    ''' assigned, so the row took the March rate of the row before it and gave 8).</summary>
    <Fact>
    Public Sub UnaRigaSenzaDataReportNonPrendeLaDataDellaPrecedente()
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 125)", New Date(2024, 3, 1), New Date(2024, 3, 31))
        For Each movimento In {New Object() {96401, New Date(2024, 3, 15)}, New Object() {96402, DBNull.Value}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, IdSedeAmm) values (@p0, 2, @p2, @p1, 110, 31, 10000002, 10000002, 1002, 1000, 0, 8, 0, 0, 0, 2)", movimento(0), movimento(1), New Date(2024, 3, 15))
        Next
        Azienda.Campo("ApriDbSede", "Id_TassoUsd") = False
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("UpdatePrevisionali", "CaricaSpesoRendiconto", 10000002.0, 2024, 2.0))
        Dim dare = Azienda.Sql(Ditta.Db, "select DareRendiconto from partitadoppia where NumeroTransazione in (96401, 96402) order by NumeroTransazione")
        Assert.Equal({8D, 1000D}, dare.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray())
    End Sub
End Class
