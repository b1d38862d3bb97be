Imports Xunit

''' <summary>
''' Slips in 005's import from another office (ImportaInHq1): the payees' tax lines and
''' the report lock of the journal rows, as ImportaParziale brings them from the synchro database.
''' </summary>
Public Class SvisteImportaInHq1PercipientiEPartitaDoppiaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ChiudiSynchro()
        Azienda.ChiudiForm()
    End Sub

    Private Shared Sub ChiudiSynchro()
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
    End Sub

    ''' <summary>ImportaInHq1.Import_PercipientiIrpef run twice copies the office's tax line once
    ''' (every run inserted it again).</summary>
    <Fact>
    Public Sub LaRitenutaImportataDueVolteNonSiRaddoppia()
        Azienda.Sql(Ditta.Db, "insert into PercipientiTesta (IDContatto, ComodoAutoNumberSede, idSedeLocale) values (5, 7001, 2)")
        Dim sy = SvisteImportaInHq1AreeBusteBancheTests.Synchro(Ditta.Db, 2.0)
        Azienda.Sql(sy, "insert into PercipientiIrpef (idPercipienti, idConto, ImportoDare, ImportoAvere, idSede, ComodoautonumberSede, IdSedeLocale) values (1, 400, 50, 0, 2, 7001, 2)")
        For volta = 1 To 2
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Import_PercipientiIrpef", Ditta.Db, sy))
        Next
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select idPercipienti from PercipientiIrpef where ComodoautonumberSede = 7001").Rows.Count)
    End Sub

    ''' <summary>ImportaInHq1.AggiornaLggReportLocked brings the office's report lock and currency of
    ''' a journal row of the project into the headquarters' row (it read a table ".partitadoppia"
    ''' that does not exist, so nothing changed).</summary>
    <Fact>
    Public Sub IlBloccoDelReportDellaSedeArrivaInSede()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, EuroDepositi, EuroPrelievi, ComodoAutoNumberSede, idSedeLocale, ReportLocked, IsoValuta) values (90, 2, @p0, @p0, 400, 10000002, 10000002, 100, 0, 8001, 2, 0, 'EUR')", New Date(2024, 5, 10))
        Dim sy = SvisteImportaInHq1AreeBusteBancheTests.Synchro(Ditta.Db, 2.0)
        Azienda.Sql(sy, "update partitadoppia set ReportLocked = 1, IsoValuta = 'KES' where ComodoAutoNumberSede = 8001")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "AggiornaLggReportLocked", 10000002.0, New Date(2024, 5, 1), New Date(2024, 5, 31), Ditta.Db, sy))
        Dim r = Azienda.Sql(Ditta.Db, "select ReportLocked, IsoValuta from partitadoppia where ComodoAutoNumberSede = 8001")
        Assert.True(CBool(r.Rows(0)("ReportLocked")))
        Assert.Equal("KES", CStr(r.Rows(0)("IsoValuta")))
    End Sub

    ''' <summary>ImportaInHq1.CaricaPdLoco replacing office 2's entries at headquarters (global
    ''' office 1): the month of the office's last entry, the 20th, is cleared too, so the entry is
    ''' staged again instead of staying as it was (the month was left out because it ends after the
    ''' 20th).</summary>
    <Fact>
    Public Sub IlMeseDellUltimaRegistrazioneSiSostituisce()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, EuroDepositi, EuroPrelievi, ComodoAutoNumberSede, idSedeLocale) values (95, 2, @p0, @p0, 400, 10000002, 10000002, 30, 0, 8002, 2)", New Date(2024, 5, 20))
        Dim sy = SvisteImportaInHq1AreeBusteBancheTests.Synchro(Ditta.Db, 2.0)
        Azienda.Campo("Identificasede", "Id_SedeGlobale") = 1.0
        Azienda.Campo("ImportaInHq1", "arrInd") = New Double() {2}
        Azienda.Campo("ImportaInHq1", "NumInd") = 0.0
        Azienda.Campo("ImportaInHq1", "Sostituisci") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "CaricaPdLoco", Ditta.Db, sy))
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "select IDTransazione from partitadoppia where NumeroTransazione = 95 and IdSede = 2").Rows.Count)
        Dim temp = "TEMPpartitadoppia" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select IDTransazione from " & temp & " where NumeroTransazione = 95 and IdSede = 2").Rows.Count)
    End Sub
End Class
