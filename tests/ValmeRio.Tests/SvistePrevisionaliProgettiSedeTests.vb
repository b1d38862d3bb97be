Imports Xunit

''' <summary>
''' Slips in the forecast exports (PerExcel_Previsionali), on the company of
''' Contabilita with funding type 1 and the branch project 10000002.
''' </summary>
Public Class SvistePrevisionaliProgettiSedeTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from tipocontributo where IdTipoContributo = 1").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into tipocontributo (IdTipoContributo, TipoContributo) values (1, @p0)", "Donor")
        End If
    End Sub

    ''' <summary>Runs a job with the forecast year and project given and every office, then puts
    ''' the globals back.</summary>
    Private Shared Sub ConAnno(anno As Integer, lavoro As Action)
        Dim prima = {Azienda.Campo("Variabili", "AnnoPrev"), Azienda.Campo("VariabiliComuni", "Id_Progetto"), Azienda.Campo("VariabiliComuni", "F_sede")}
        Azienda.Campo("Variabili", "AnnoPrev") = CDbl(anno)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Azienda.Campo("VariabiliComuni", "F_sede") = 0.0
        Try
            lavoro()
        Finally
            Azienda.Campo("Variabili", "AnnoPrev") = prima(0)
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = prima(1)
            Azienda.Campo("VariabiliComuni", "F_sede") = prima(2)
        End Try
    End Sub

    Private Sub Previsione(anno As Integer, tasso As Decimal, mese1 As Decimal)
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, ANNO, IdConto, IdValuta, Tasso, Mese1, IdRisorsa, idsedecompetenza) values (10000002, @p0, 100, 1002, @p1, @p2, 1, 2)", anno, tasso, mese1)
    End Sub

    ''' <summary>StringaRiepPrevProgetti on January's 100 at rate 2 and 300 at rate 4 of one
    ''' project, year and funding type gives 50 + 75 = 125, as its earlier and later totals
    ''' convert (the sum over the average rate gave 133.33).</summary>
    <Fact>
    Public Sub IlRiepilogoConverteOgniRigaAlSuoCambio()
        Previsione(2031, 2, 100)
        Previsione(2031, 4, 300)
        Dim r As DataTable = Nothing
        ConAnno(2031, Sub() r = Azienda.Sql(Ditta.Db, CStr(Azienda.Chiama("PerExcel_Previsionali", "StringaRiepPrevProgetti", False))))
        Assert.Equal(125D, Math.Round(CDec(Assert.Single(r.Rows)("Mese1")), 2))
    End Sub

    ''' <summary>EsportaDettPrevisionaleProgettiSede: the closing balance F8 is F2:F6 less F7 (the
    ''' formula named the Italian somma, which the sheet does not know), and a structure-cost
    ''' recovery from March to May sits in the forecast columns of March, April and May (it began
    ''' in January's).</summary>
    <Fact>
    Public Sub IlCashDeiProgettiChiudeEMetteIRecuperiNeiLoroMesi()
        Previsione(2033, 1, 10)
        Azienda.Sql(Ditta.Db, "insert into ProgettiDettaglioRecuperi (IdProgetto, IdValuta, dataInizio, dataFine, ValMensile) values (10000002, 1001, @p0, @p1, 30)", New Date(2033, 3, 1), New Date(2033, 5, 31))
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        Try
            xl.Application.Cells.Item(6, 6).Value = 40
            ConAnno(2033, Sub() Azienda.ModaliChiuse(Sub() Azienda.Chiama("PerExcel_Previsionali", "EsportaDettPrevisionaleProgettiSede", False)))
            Dim v = Function(r As Integer, c As Integer) CDbl(If(xl.Application.Cells.Item(r, c).Value, 0.0))
            Assert.Equal(Enumerable.Range(2, 5).Sum(Function(r) v(r, 6)) - v(7, 6), v(8, 6))
            Assert.Equal("Recupero Oneri di struttura", CStr(xl.Application.Cells.Item(16, 5).Value))
            Assert.Equal("0 0 -30 -30 -30 0 0 0 0 0 0 0", String.Join(" ", Enumerable.Range(1, 12).Select(Function(m) v(17, 6 + 2 * m))))
        Finally
            xl.Application.DisplayAlerts = False
            xl.Quit()
        End Try
    End Sub
End Class
