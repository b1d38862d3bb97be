Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the budget functions (FunzioniBudget): the AICS reserve count writes to
''' every project and clears the direct-cost flag of other projects' accounts, the purchase
''' procedure look-up ignores the procedure type, and the budget template export (FunzioniXlsBudget)
''' takes the eligible budget from another column than the first budget.
''' </summary>
Public Class SvisteFunzioniBudgetTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 52, 'D.07', 4, 1)"

    ''' <summary>Budgets > AICS import (ImportAics): with project 10000002 picked, entering the
    ''' reserves box, emptied, fills it from F_NrRes with the project's highest reserve number, 3. The
    ''' placeholder project keeps its own count (0) and its forfait account keeps its direct-cost
    ''' flag (the update had no project filter, and the ContiRes reset matched any project's
    ''' accounts).</summary>
    <Fact>
    Public Sub IlNumeroDiRiserveToccaSoloIlProgettoScelto()
        Azienda.Sql(Ditta.Db, "update progetti set IdConto1 = 0 where id in (10000001, 10000002)")
        Azienda.Sql(Ditta.Db, Conto, 761, "Personale sede", "A.76.1", 10000001)
        Azienda.Sql(Ditta.Db, Conto, 762, "Personale progetto", "A.76.2", 10000002)
        Azienda.Sql(Ditta.Db, "insert into ContiRes (IDConto, CDiretto) values (761, 1)")
        Azienda.Sql(Ditta.Db, "insert into ContiForfait (IDconto, QuotaForfait, QuotaFissa) values (761, 10, 0), (762, 10, 0)")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm, NrRes) values (7601, 1, @p0, @p0, 762, 52, 10000002, 10000002, 1001, 100, 0, 100, 0, @p1, 1, 1, 3)", New Date(2024, 6, 3), "Stipendio")
        Dim f = Apri("ImportAics")
        Azienda.ModaliChiuse(Sub()
                                 Scegli(f, "DCProgetto", 10000002)
                                 Controllo(f, "NrRes").Text = ""
                                 Azienda.Evento(Controllo(f, "NrRes"), "OnEnter", EventArgs.Empty)
                             End Sub)
        Assert.Equal("3", Controllo(f, "NrRes").Text)
        Dim r = Azienda.Sql(Ditta.Db, "select id, IdConto1 from progetti where id in (10000001, 10000002) order by id")
        Assert.Equal({"10000001:0", "10000002:3"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1)))
        Assert.True(CBool(Azienda.Sql(Ditta.Db, "select CDiretto from ContiRes where IDConto = 761").Rows(0)(0)))
        Assert.False(CBool(Azienda.Sql(Ditta.Db, "select CDiretto from ContiRes where IDConto = 762").Rows(0)(0)))
    End Sub

    ''' <summary>The purchase procedure of an asset of 1500 euro, type 1 (goods), funder AICS76:
    ''' of two bands 0-5000 of that funder, one for type 2 and one for type 1, F_Procedura gives the
    ''' type 1 band (the type filter bound only to the last OR branch, and the type 2 band came
    ''' first).</summary>
    <Fact>
    Public Sub LaProceduraDAcquistoRispettaIlTipo()
        Azienda.Sql(Ditta.Db, "insert into CespitiProceduraAcquisti (ID, Descrizione, Minimo, Massimo, Finanziatore, IdTipo) values (761, @p0, 0, 5000, 'AICS76', 2), (762, @p1, 0, 5000, 'AICS76', 1)", "Servizi", "Forniture")
        Assert.Equal(762.0, CDbl(Azienda.Chiama("FunzioniBudget", "F_Procedura", 1500.0, "Euro", New Date(2024, 6, 3), 1.0, "AICS76")))
    End Sub

    ''' <summary>The budget template export (FunzioniXlsBudget.EsportaStTemplateBudget) with no
    ''' revision, in KES, neither euro nor the project's report currency: the account approved at 800
    ''' and proposed at 1000 shows 800 as first budget and as eligible budget (the eligible budget
    ''' took the proposal, 1000).</summary>
    <Fact>
    Public Sub IlTemplateSenzaRevisioneUsaLoStessoBudget()
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetXls40")
        Azienda.Sql(Ditta.Db, "insert into BudgetXls40 (ID, IDConto, IDValuta, NumeroConto, NomeConto, ContoReport, BudgetApproved, BudgetProposal) values (10000001, 100, 1002, 'C.IV.1.1', @p0, 'C.IV.1.1', 800, 1000)", "Banca Roma")
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        xl.Application.ActiveSheet.Name = "BudgetAndExpenditures"
        Dim filtri = {"Id_Progetto", "Id_Valuta", "NomeContabilità"}
        Dim prima = filtri.Select(Function(n) Azienda.Campo("VariabiliComuni", n)).ToArray()
        Dim giorni = Enumerable.Repeat(New Date(2024, 1, 1), 21).ToArray()
        Try
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
            Azienda.Campo("VariabiliComuni", "Id_Valuta") = 1002.0
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("FunzioniXlsBudget", "EsportaStTemplateBudget", 0, giorni(0), New Date(2024, 12, 31), giorni(0), New Date(2024, 12, 31), CShort(0), 0, "KES", "BudgetXls40", False, giorni))
        Finally
            For k = 0 To filtri.Length - 1
                Azienda.Campo("VariabiliComuni", filtri(k)) = prima(k)
            Next
        End Try
        Assert.Equal("800 800", CStr(xl.Application.Cells.Item(5, 3).Value) & " " & CStr(xl.Application.Cells.Item(5, 5).Value))
    End Sub
End Class
