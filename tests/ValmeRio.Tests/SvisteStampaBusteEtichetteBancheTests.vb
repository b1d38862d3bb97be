Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the payslip print by project (Avvio_stampe), the Italian labels of the
''' chart of accounts (Avvio_utilities) and the bank details of the accounts (Banche).
''' </summary>
Public Class SvisteStampaBusteEtichetteBancheTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Print menu (Avvio_1 Command5), Command40, Yes to reload, year 2024: a payslip whose
    ''' other deductions and line withdrawal were never filled in gets its charges (INPS 100 + 200)
    ''' and its line's 1000 in the print table, and a credit payslip's line of 50 is printed as a
    ''' cost of -50.</summary>
    <Fact>
    Public Sub LaStampaPerProgettoTieneOneriECostiDelleBusteSenzaTrattenuteEDegliAccrediti()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into bustetesta (IdBusta, IDContatto, Debito_Credito, DataBusta, DataReport, IdValuta, NumeroTransazione, NettoInBusta, InpsDipendente, InpsDatore) values (7001, 4003, 'Debito', @p0, @p0, 1001, 7001, 700, 100, 200)", New Date(2024, 3, 15))
        Azienda.Sql(db, "insert into bustedettaglio (IdBusta, IdProgetto, IDConto, ImportoDepositi, EuroDepositi, EuroPrelievi, Description) values (7001, 10000002, 100, 1000, 1000, 0, @p0)", "Stipendio")
        Azienda.Sql(db, "insert into bustetesta (IdBusta, IDContatto, Debito_Credito, DataBusta, DataReport, IdValuta, NumeroTransazione, NettoInBusta, AltreTrattenute) values (7002, 4003, 'Credito', @p0, @p0, 1001, 7002, 50, 0)", New Date(2024, 3, 20))
        Azienda.Sql(db, "insert into bustedettaglio (IdBusta, IdProgetto, IDConto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description) values (7002, 10000002, 100, 50, 0, 50, 0, @p0)", "Rimborso")
        SvisteBustePagaTests.StampaCostiPerProgetto2024()
        Dim t = Azienda.Sql(db, "select BusteTesta_IdBusta, OneriProgetto, CostoValProgetto, CostoEuroProgetto from tmpStampaBusteProgetti order by BusteTesta_IdBusta")
        Assert.Equal("7001:300:1000:1000 7002:0:-50:-50", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(IsDBNull(v), "null", CDec(v).ToString("0")))))))
    End Sub

    ''' <summary>Utilities > Command34 (Italian labels), answered Yes twice: an account of another
    ''' project that shares a report code with the main chart's bank account adds no label of its
    ''' own, so the bank account keeps its one label and its name.</summary>
    <Fact>
    Public Sub LeEtichetteDeiContiRestanoQuelleDelPianoPrincipale()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7100, @p0, 'C.IV.1.1', 'C.IV.1.1', 10000002, 31, 'C.IV.1', 3, 1)", "Banca Sud")
        Dim menu = Apri("Avvio_utilities")
        Clic(menu, "Command34")
        Clic(menu, "Command34")
        Dim etichette = Azienda.Sql(db, "select Italiano from dizionario where NomeTabella = 'Conti' and BudgetItem = 'C.IV.1.1'")
        Assert.Equal({"Banca Roma"}, etichette.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal("Banca Roma", CStr(Azienda.Sql(db, "select NomeConto from conti where IdConto = 100").Rows(0)(0)))
    End Sub

    ''' <summary>Banche: after viewing the Roma account with its bank details, double-clicking the
    ''' Nairobi account, whose bank fields are empty (NULL), and picking its currency saves no ABI,
    ''' CAB, account number, IBAN or SWIFT of Roma's on Nairobi's row.</summary>
    <Fact>
    Public Sub UnContoSenzaDatiBancariNonPrendeQuelliDelContoVistoPrima()
        Dim db = Ditta.Db
        Azienda.Sql(db, "update gruppicoge set BExcl = 0 where IDGruppo = 31")
        Azienda.Sql(db, "insert into BancheSedi (IDConto, nomeconto, Intestatario, ABI, CAB, ccorrente, cin, IBAN, Swift, IDProgetto, IDSede, IDValuta) values (100, @p0, @p1, '03069', '05000', '100000123456', 'X', 'IT60X0306905000100000123456', 'BCITITMM', 10000001, 1, 1001)", "Intesa Roma", "ONG")
        Azienda.Sql(db, "insert into BancheSedi (IDConto, IDProgetto, IDSede, IDValuta) values (110, 10000002, 2, 1002)")
        Dim f = Apri("Banche")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        For Each conto In {100, 110}
            g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("IDConto").Value) = conto).Cells("NomeConto")
            Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
        Next
        Azienda.ModaliChiuse(Sub() Scegli(f, "DataCombo4", 1002))
        Dim r = Azienda.Sql(db, "select ABI, CAB, ccorrente, IBAN, Swift from BancheSedi where IDConto = 110").Rows(0)
        Assert.Equal("||||", String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v).Trim())))
    End Sub
End Class
