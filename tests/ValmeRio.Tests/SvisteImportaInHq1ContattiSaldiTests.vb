Imports Xunit

''' <summary>
''' Slips in the import from an office's synchro copy (ImportaInHq1), driven as
''' ImportaParziale drives it: the company open, cn_Synchro open on the server, the synchro copy a
''' database of its own.
''' </summary>
Public Class SvisteImportaInHq1ContattiSaldiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A synchro copy of its own, with the given tables made empty as the company's.</summary>
    Private Function Sorgente(nome As String, ParamArray tabelle() As String) As String
        Dim db = Ditta.Db & nome
        Azienda.Sql("master", "CREATE DATABASE [" & db & "]")
        For Each t In tabelle
            Azienda.Sql(db, "select * into " & t & " from [" & Ditta.Db & "].[dbo].[" & t & "] where 1 = 0")
        Next
        Return db
    End Function

    ''' <summary>Runs one step of the import from the synchro copy, as ImportaParziale does, and
    ''' returns the messages it shows.</summary>
    Private Function Importa(metodo As String, sorgente As String) As List(Of String)
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sorgente & ";"
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        CallByName(cnSynchro, "Open", CallType.Method, Azienda.Campo("ApriDbSede", "ConnServer"))
        Try
            Return Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", metodo, Ditta.Db, sorgente))
        Finally
            CallByName(cnSynchro, "Close", CallType.Method)
        End Try
    End Function

    ''' <summary>Import_contatti on the consolidated office (Id_SedeGlobale 1) takes a contact made
    ''' at office 1 only when a journal line of the synchro copy names it: of two such contacts, the
    ''' one with a posting comes in and the other stays out (the EXISTS compared PartitaDoppia's
    ''' IdContatto with itself, so one posting let every contact in).</summary>
    <Fact>
    Public Sub DellaSedeUnoEntraSoloIlContattoConPrimaNota()
        Dim s = Sorgente("C", "contatti")
        Azienda.Sql(s, "create table partitadoppia (NumeroTransazione int NULL, IdContatto int NULL)")
        Azienda.Sql(s, "insert into contatti (IdContatto, NomeSocietà, idSedeLocale, Chiuso) values (7001, @p0, 1, 0), (7002, @p1, 1, 0)", "Senza prima nota", "Con prima nota")
        Azienda.Sql(s, "insert into partitadoppia (NumeroTransazione, IdContatto) values (1, 7002)")
        Assert.Empty(Importa("Import_contatti", s))
        Dim r = Azienda.Sql(Ditta.Db, "select IdContatto from contatti where IdContatto in (7001, 7002)")
        Assert.Equal({7002}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Import_cashbalance of an office's balance without a project, where head office has
    ''' that day's balance of a project for the same office and currency: the project's balance
    ''' stays and the one without a project is added (the lookup left the project out and wrote
    ''' the office's figures, and a NULL project, over the project's row).</summary>
    <Fact>
    Public Sub IlSaldoSenzaProgettoNonSovrascriveQuelloDiUnProgetto()
        Dim s = Sorgente("B", "cashbalance")
        Azienda.Sql(Ditta.Db, "insert into cashbalance (Date, IdSede, IdValuta, Idprogetto, Cash, idSedeLocale, ComodoAutoNumberSede) values (@p0, 2, 1001, 10000002, 100, 2, 5002)", New Date(2024, 3, 31))
        Azienda.Sql(s, "insert into cashbalance (Date, IdSede, IdValuta, Idprogetto, Cash, idSedeLocale, ComodoAutoNumberSede) values (@p0, 2, 1001, NULL, 50, 2, 6002)", New Date(2024, 3, 31))
        Assert.Empty(Importa("Import_cashbalance", s))
        Dim r = Azienda.Sql(Ditta.Db, "select Idprogetto, Cash from cashbalance where IdSede = 2 order by Cash")
        Assert.Equal({"-:50", "10000002:100"}, r.Rows.Cast(Of DataRow).Select(Function(x) If(IsDBNull(x(0)), "-", CStr(x(0))) & ":" & CStr(x(1))))
    End Sub
End Class
