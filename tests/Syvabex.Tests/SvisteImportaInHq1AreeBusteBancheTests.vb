Imports Xunit

''' <summary>
''' Slips in 005's import from another office (ImportaInHq1), as ImportaParziale runs
''' it: the company's backup restored as this computer's synchro database, office 2's rows added
''' there, then imported into the company.
''' </summary>
Public Class SvisteImportaInHq1AreeBusteBancheTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = New Date(2023, 12, 31)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>The company's backup restored as this computer's synchro database and opened as
    ''' ImportaParziale opens it, this computer being head office <paramref name="globale"/>.</summary>
    Friend Shared Function Synchro(db As String, globale As Double) As String
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim bak = "C:\coge\Backup\" & db & ".bak"
        Azienda.Sql("master", "BACKUP DATABASE [" & db & "] TO DISK = N'" & bak & "'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'" & bak & "' WITH REPLACE")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        CallByName(cnSynchro, "Open", CallType.Method, Azienda.Campo("Variabili", "StringaSynchro"))
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Azienda.Campo("Identificasede", "Id_SedeGlobale") = globale
        Return sy
    End Function

    ''' <summary>Import_AreeGeograficheSede with an area linked to two offices keeps both links (each
    ''' office's row overwrote the area's first one, so only the last link was left).</summary>
    <Fact>
    Public Sub UnAreaConDueSediLeTieneEntrambe()
        Azienda.Sql(Ditta.Db, "delete from AreeGeograficheSede where IdAreaGeo = 7")
        Dim sy = Synchro(Ditta.Db, 2.0)
        Azienda.Sql(sy, "insert into AreeGeograficheSede (IdAreaGeo, IdSede) values (7, 2), (7, 3)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Import_AreeGeograficheSede", Ditta.Db, sy))
        Dim r = Azienda.Sql(Ditta.Db, "select IdSede from AreeGeograficheSede where IdAreaGeo = 7 order by IdSede")
        Assert.Equal({2, 3}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Import_BustePagaIrpef with a slip of two tax rows keeps each row's account and amount
    ''' (both rows were overwritten with the last one's).</summary>
    <Fact>
    Public Sub LeTasseDiUnaBustaRestanoDistinte()
        Azienda.Sql(Ditta.Db, "delete from bustetesta where IdBusta = 501")
        Azienda.Sql(Ditta.Db, "insert into bustetesta (IdBusta, DataBusta, IdSede) values (501, @p0, 2)", New Date(2024, 5, 31))
        Dim sy = Synchro(Ditta.Db, 1.0)
        Azienda.Sql(sy, "insert into BustePagaIrpef (idbusta, idConto, ImportoDare, Comodoautonumbersede, idsedelocale) values (501, 400, 10, 1002, 2), (501, 410, 20, 2002, 2)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Import_BustePagaIrpef", Ditta.Db, sy, 2.0))
        Dim r = Azienda.Sql(Ditta.Db, "select idConto, ImportoDare from BustePagaIrpef where idbusta = 501 order by idConto")
        Assert.Equal({"400 10", "410 20"}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0)) & " " & CInt(x(1))))
    End Sub

    ''' <summary>Import_banche on a bank the company already holds takes the office's new CIN (the
    ''' update copied every field but CIN).</summary>
    <Fact>
    Public Sub LaBancaPrendeIlCinNuovo()
        Azienda.Sql(Ditta.Db, "delete from banche where IDConto = 100")
        Azienda.Sql(Ditta.Db, "insert into banche (IDConto, IDSede, Banca, CIN, ComodoAutoNumberSede, idSedeLocale) values (100, 2, @p0, 'A', 100, 2)", "Banca Nairobi")
        Dim sy = Synchro(Ditta.Db, 2.0)
        Azienda.Sql(sy, "update banche set CIN = 'B' where IDConto = 100")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Import_banche", Ditta.Db, sy))
        Assert.Equal("B", CStr(Azienda.Sql(Ditta.Db, "select CIN from banche where IDConto = 100").Rows(0)(0)))
    End Sub
End Class
