Imports Xunit

''' <summary>
''' Slips in 007's import from the synchronisation database (ImportaInHq1), run as the
''' menu ImportaParziale runs a step: cn_Synchro opened on the server, StringaSynchro naming the
''' synchro database, the company as the target.
''' </summary>
Public Class SvisteImportaInHq1FinanziatoriPercipientiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A synchro database holding empty copies of the company's tables named.</summary>
    Private Function DbSynchro(ParamArray tabelle() As String) As String
        Dim db = "Sy" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Azienda.Sql("master", "CREATE DATABASE [" & db & "]")
        For Each t In tabelle
            Azienda.Sql(Ditta.Db, "select * into [" & db & "].[dbo].[" & t & "] from [" & Ditta.Db & "].[dbo].[" & t & "] where 1 = 0")
        Next
        Return db
    End Function

    ''' <summary>Runs one import step from the synchro database into the company.</summary>
    Private Sub Importa(passo As String, synchro As String)
        Dim server = CStr(Azienda.Campo("ApriDbSede", "ConnServer"))
        Azienda.Campo("Variabili", "StringaSynchro") = server & "Database=" & synchro & ";"
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        CallByName(cnSynchro, "Open", CallType.Method, server)
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", passo, Ditta.Db, synchro))
        Finally
            CallByName(cnSynchro, "Close", CallType.Method)
        End Try
    End Sub

    ''' <summary>Import_finanziatore on a funder a branch entered twice keeps one copy of it: the
    ''' trimming of repeated funders deleted every copy, and with nothing in the synchro database
    ''' to bring it back the funder was gone.</summary>
    <Fact>
    Public Sub UnFinanziatoreDoppioNeTieneUnaCopia()
        Dim synchro = DbSynchro("finanziatore")
        Azienda.Sql(Ditta.Db, "delete from finanziatore")
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore, idSedeLocale) values (7, @p0, 2), (7, @p0, 2), (8, @p1, 2)", "Fondo A", "Fondo B")
        Importa("Import_finanziatore", synchro)
        Dim r = Azienda.Sql(Ditta.Db, "select idFinanziatore from finanziatore order by idFinanziatore")
        Assert.Equal({7, 8}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Import_PercipientiDettaglio does not copy again a payee's detail row the company
    ''' already holds: the check looked for its key among the payee headers, so every run added the
    ''' branch's detail rows once more and their amounts counted twice.</summary>
    <Fact>
    Public Sub IlDettaglioPercipienteGiaImportatoNonSiRaddoppia()
        Dim synchro = DbSynchro("PercipientiDettaglio")
        Const Riga = "insert into [{0}].[dbo].[PercipientiDettaglio] (IdPercipienti, IdProgetto, IDConto, EuroPrelievi, ImportoPrelievi, ImpIva, Description, ComodoAutoNumberSede, idSedeLocale) values (40, 10000002, 100, 250, 250, 0, @p0, 5002, 2)"
        Azienda.Sql(Ditta.Db, "delete from PercipientiDettaglio")
        Azienda.Sql(Ditta.Db, String.Format(Riga, Ditta.Db), "Consulenza")
        Azienda.Sql(Ditta.Db, String.Format(Riga, synchro), "Consulenza")
        Importa("Import_PercipientiDettaglio", synchro)
        Dim r = Azienda.Sql(Ditta.Db, "select count(*), sum(EuroPrelievi) from PercipientiDettaglio where ComodoAutoNumberSede = 5002")
        Assert.Equal(1, CInt(r.Rows(0)(0)))
        Assert.Equal(250D, CDec(r.Rows(0)(1)))
    End Sub
End Class
