Imports Xunit

''' <summary>
''' Slips in the balance exports of Per_excel, on the company of Contabilita with the
''' staff group Personale (costs): subgroup Stipendi (Roma 100, Nairobi 200) and Contributi (INPS 50).
''' </summary>
Public Class SvisteExcelBilanciTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from gruppicoge where IDGruppo = 901").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 4, 2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 4)", "Oneri")
            Azienda.Sql(db, "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'TmpBilancio') CREATE TABLE TmpBilancio (IDConto int NULL, IDgruppocoge int NULL, idprogettorendiconto int NULL, ParzialeEuroConto decimal(18,2) NULL, AnnoPrecedente decimal(18,2) NULL, Apertura decimal(18,2) NULL, MovDare decimal(18,2) NULL, MovAvere decimal(18,2) NULL, Saldo decimal(18,2) NULL)")
            For Each g In {New Object() {1, "Stipendi", "Roma", 100}, New Object() {2, "Stipendi", "Nairobi", 200}, New Object() {3, "Contributi", "INPS", 50}}
                Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, Sottogruppi, Dettagli, BudgetItem, category, IDMacro, Number) values (@p0 + 900, @p1, 'Personale', @p2, @p3, @p4, '4', 4, @p0)", g(0), If(CInt(g(0)) < 3, "4.01", "4.02"), g(1), g(2), "4.0" & CStr(g(0)))
                Azienda.Sql(db, "insert into TmpBilancio (IDConto, IDgruppocoge, Apertura, MovDare, MovAvere, Saldo, ParzialeEuroConto) values (@p0 + 900, @p0 + 900, 0, @p1, 0, @p1, @p1)", g(0), g(1 + 2))
            Next
        End If
    End Sub

    ''' <summary>Runs an export of 2024 on a new workbook, as the balance form does, and gives back
    ''' the cell reader.</summary>
    Private Shared Function Esporta(metodo As String) As Func(Of Integer, Integer, String)
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        For Each memoria In {"MemoryConto", "memoryMastro", "memoryQuadro"}
            Azienda.Campo("Per_excel", memoria) = ""
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_excel", metodo, New Date(2024, 1, 1), New Date(2024, 12, 31)))
        Return Function(r, c) CStr(xl.Application.Cells.Item(r, c).Value)
    End Function

    ''' <summary>Balance attachments (Crea_Excel_AllegatiBilancio): the group Personale and its
    ''' section total 350, the sum of the rows, not 700 (or 650) with the subgroup totals counted
    ''' again.</summary>
    <Fact>
    Public Sub GliAllegatiNonSommanoDueVolteITotaliDeiConti()
        Dim v = Esporta("Crea_Excel_AllegatiBilancio")
        Dim totali = Enumerable.Range(1, 60).Where(Function(r) If(v(r, 2), "").StartsWith("Totale")).Select(Function(r) v(r, 2).Split(" "c).Last() & "=" & v(r, 6))
        Assert.Equal("Stipendi=300 Contributi=50 Personale=350 1=350", String.Join(" ", totali))
    End Sub

    ''' <summary>Balances by account (Crea_Excel_EsportaSaldi) run (a Double was set to "") and
    ''' write each account once, below the subtotal rows, not also on the row after it.</summary>
    <Fact>
    Public Sub ISaldiSiEsportanoUnaVoltaPerConto()
        Azienda.Sql(Ditta.Db, "update gruppicoge set IdGruppi = null where IDGruppo = 31")
        Dim v As Func(Of Integer, Integer, String)
        Try
            v = Esporta("Crea_Excel_EsportaSaldi")
        Finally
            Azienda.Sql(Ditta.Db, "update gruppicoge set IdGruppi = 'C.IV.1' where IDGruppo = 31")
        End Try
        Assert.Equal("Roma - Nairobi - INPS -", String.Join(" ", Enumerable.Range(7, 6).Select(Function(r) If(v(r, 6), "-"))))
    End Sub

    ''' <summary>Suppliers' balances (Estrai_fornitori) of two suppliers of one group: the grand
    ''' total of the subtotals counts both rows of the export, the last one too.</summary>
    <Fact>
    Public Sub ISaldiFornitoriTotalizzanoAncheLUltimaRiga()
        For Each f In {New Object() {5101, "Alfa", 40}, New Object() {5102, "Beta", 60}}
            Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà) values (@p0, @p1)", f(0), f(1))
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, IdContatto, IdSedeCompetenza) values (@p0, 1, @p1, @p1, 901, 901, 10000001, 10000001, 1001, @p2, 0, @p2, 0, @p0, 1)", f(0), New Date(2024, 6, 1), f(2))
        Next
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        ' The filters of the query are globals that other jobs set: here the whole ledger.
        Dim filtri = {"NomeContabilità", "Id_Progetto", "Id_sede", "Id_SedeAmm", "Id_Valuta", "ContoInizio", "ContoFine", "RaggruppaSedeAmm"}
        Dim prima = filtri.Select(Function(n) Azienda.Campo("VariabiliComuni", n)).ToArray()
        Dim tutto = New Object() {"Partitadoppia", 0.0, 0.0, 0.0, 0.0, "", "", False}
        Try
            For k = 0 To filtri.Length - 1
                Azienda.Campo("VariabiliComuni", filtri(k)) = tutto(k)
            Next
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_excel", "Estrai_fornitori", New Date(2024, 1, 1), New Date(2024, 12, 31), False))
        Finally
            For k = 0 To filtri.Length - 1
                Azienda.Campo("VariabiliComuni", filtri(k)) = prima(k)
            Next
        End Try
        Dim totale = Enumerable.Range(5, 10).First(Function(r) CStr(xl.Application.Cells.Item(r, 1).Value) = "Grand Total")
        Assert.Equal("100", CStr(xl.Application.Cells.Item(totale, 11).Value))
    End Sub

    ''' <summary>Project's balance (Crea_Excel_Bilancio_Progetto) of a year with no movement: the
    ''' workbook reaches the Save dialog as CBilancio.xlsx, as the other balances name it, and is
    ''' saved.</summary>
    <Fact>
    Public Sub IlBilancioDelProgettoSiSalva()
        Dim prima = Azienda.Campo("VariabiliComuni", "Id_Progetto")
        Dim cartella As String
        Try
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
            cartella = Salvando(Sub() Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_excel", "Crea_Excel_Bilancio_Progetto", New Date(2030, 1, 1), New Date(2030, 12, 31))))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = prima
        End Try
        Assert.True(IO.File.Exists(IO.Path.Combine(cartella, "CBilancio.xlsx")))
    End Sub
End Class
