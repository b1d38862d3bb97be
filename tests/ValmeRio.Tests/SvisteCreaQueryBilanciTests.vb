Imports Xunit

''' <summary>
''' Slips in the schema's views: the views of the balance sheet's sides (CreaQueryBilanci)
''' give BilancioMix the groups that are neither headquarters' (BilancioHQ) nor local (BilancioLoco).
''' </summary>
Public Class SvisteCreaQueryBilanciTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A headquarters' bank group (C.IV.1.1, macro 3) and a payables group that no list
    ''' names (D.XIV.1, macro 2): the views' rebuild (CreaQueryBilanci) puts the payables group in
    ''' BilancioMix and leaves the bank group out (the subqueries named GruppiCogeRiclCee's columns,
    ''' bound to the outer row and tested no membership in the other views, and the bank group was
    ''' taken as mixed too).</summary>
    <Fact>
    Public Sub UnGruppoNeDiSedeNeLocaleVaNeiMisti()
        Azienda.Sql(Ditta.Db, "insert into GruppiCogeRiclCee (IDMacroContiCoge, IdCodice, Conto) values (3, 'C.IV.1.1', @p0), (2, 'D.XIV.1', @p1)", "Banche sede", "Debiti diversi")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaQueryBilanci"))
        Assert.Equal({"2 D.XIV.1"}, Azienda.Sql(Ditta.Db, "select Id, IdGruppi from BilancioMix where IdGruppi in ('C.IV.1.1', 'D.XIV.1')").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & " " & CStr(r(1))))
    End Sub
End Class
