Imports Xunit

''' <summary>
''' Slips in 007's import from another office (ImportaInHq1): the useful accounts
''' table and the projects, as ImportaParziale brings them from the synchro database.
''' </summary>
Public Class SvisteImportaInHq1ContiUtiliProgettiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The company's backup restored as this computer's synchro database, opened as
    ''' ImportaParziale opens it, with this computer as office 2 importing from it.</summary>
    Private Function Synchro() As String
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim bak = "C:\coge\Backup\" & Ditta.Db & ".bak"
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'" & bak & "'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'" & bak & "' WITH REPLACE")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        CallByName(cnSynchro, "Open", CallType.Method, Azienda.Campo("Variabili", "StringaSynchro"))
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Azienda.Campo("Identificasede", "Id_SedeGlobale") = 2.0
        Return sy
    End Function

    Private Shared Sub ChiudiSynchro()
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
    End Sub

    ''' <summary>ImportaInHq1.Update_tabellacontiutili refreshes the rows the office also holds and
    ''' leaves a row of its own, absent from the office's data, as it is (it was emptied).</summary>
    <Fact>
    Public Sub UnaVoceAssenteNellaSedeNonSiSvuota()
        Azienda.Sql(Ditta.Db, "delete from tabellacontiutili where ID = 9001")
        Dim sy = Synchro()
        Azienda.Sql(Ditta.Db, "insert into tabellacontiutili (ID, Description, IDConto) values (9001, @p0, 100)", "Cassa Roma")
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Update_tabellacontiutili", Ditta.Db, sy, 0.0))
        Finally
            ChiudiSynchro()
        End Try
        Dim r = Azienda.Sql(Ditta.Db, "select Description, IDConto from tabellacontiutili where ID = 9001")
        Assert.Equal({"Cassa Roma", "100"}, r.Rows(0).ItemArray.Select(Function(v) Convert.ToString(v)))
    End Sub

    ''' <summary>ImportaInHq1.Import_progetti, the office's data prevailing: a project the office
    ''' renamed takes the new title and its budget table the new name, so the budget is still found
    ''' (the rename compared the new title with itself and never ran).</summary>
    <Fact>
    Public Sub IlBudgetSegueIlTitoloNuovo()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0 where ID = 10000002", "Pozzi")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "Pozzi"))
        Dim sy = Synchro()
        Azienda.Sql(sy, "update progetti set Description = @p0 where ID = 10000002", "Pozzi Nord")
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", "Import_progetti", Ditta.Db, sy, False))
        Finally
            ChiudiSynchro()
        End Try
        Assert.Equal("Pozzi Nord", CStr(Azienda.Sql(Ditta.Db, "select Description from progetti where ID = 10000002").Rows(0)(0)))
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select name from sysobjects where name = @p0", "Pozzi Nord").Rows.Count)
    End Sub
End Class
