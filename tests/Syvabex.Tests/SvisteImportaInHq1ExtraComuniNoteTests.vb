Imports Xunit

''' <summary>
''' Slips in 005's import from an office's synchro copy (ImportaInHq1), driven as
''' ImportaParziale drives it: the company open, cn_Synchro open on the server, the synchro copy a
''' database of its own.
''' </summary>
Public Class SvisteImportaInHq1ExtraComuniNoteTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("Identificasede", "Id_SedeGlobale") = 1.0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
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

    ''' <summary>Runs one step of the import from the synchro copy (StringaSynchro), the bulk
    ''' insert reading the database named DbSource, as ImportaParziale does.</summary>
    Private Sub Importa(metodo As String, sorgente As String, Optional dbSource As String = Nothing)
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sorgente & ";"
        Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
        If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
        CallByName(cnSynchro, "Open", CallType.Method, Azienda.Campo("ApriDbSede", "ConnServer"))
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ImportaInHq1", metodo, Ditta.Db, If(dbSource, sorgente)))
        Finally
            CallByName(cnSynchro, "Close", CallType.Method)
        End Try
    End Sub

    ''' <summary>Import_partitadoppiaExtra through its bulk insert keeps an office's line's
    ''' currency and accounting amounts (DValuta, AValuta, DContab, AContab), as the row-by-row
    ''' copy does (the bulk insert left them out).</summary>
    <Fact>
    Public Sub LaRigaExtraImportataTieneGliImportiInValuta()
        Dim s = Sorgente("X", "partitadoppiaExtra")
        Azienda.Sql(s, "insert into partitadoppiaExtra (NumeroTransazione, IdSede, idprogettorendiconto, idSedeLocale, Seleziona, Dividi, DValuta, AValuta, DContab, AContab) values (1, 2, 10000002, 2, 0, 1, 1500, 0, 10, 0)")
        Importa("Import_partitadoppiaExtra", s)
        Dim r = Azienda.Sql(Ditta.Db, "select DValuta, DContab from partitadoppiaExtra where NumeroTransazione = 1 and IdSede = 2")
        Assert.Equal({1500D, 10D}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) If(IsDBNull(v), -1D, CDec(v))))
    End Sub

    ''' <summary>Import_comuni run twice adds a town of the office that has no state once (NULL
    ''' never equalled NULL, so the town came in again on every run).</summary>
    <Fact>
    Public Sub IlComuneSenzaStatoEntraUnaVolta()
        Dim s = Sorgente("C", "comuni")
        Azienda.Sql(s, "insert into comuni (DES_COMUNE, IdStato, idSedeLocale) values (@p0, NULL, 2)", "Kisumu")
        Importa("Import_comuni", s)
        Importa("Import_comuni", s)
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from comuni where DES_COMUNE = @p0", "Kisumu").Rows(0)(0)))
    End Sub

    ''' <summary>Import_NotaDettaglio's row-by-row copy, run when the bulk insert fails (here the
    ''' database it names lacks the table): the two detail lines of an office's note both come in
    ''' and another note's line stays as it was (every line of a note was written over the same
    ''' row; IdNotaDettaglio is 0 on every line, so it cannot tell them apart either).</summary>
    <Fact>
    Public Sub OgniRigaDellaNotaHaLaSuaRiga()
        Const Nota = 22024000121D, Altra = 22024000131D
        Dim s = Ditta.Db & "N"
        Azienda.Sql("master", "CREATE DATABASE [" & s & "]")
        Azienda.Sql(s, "create table NotaDettaglio (idAutonumber int NOT NULL, IdNota decimal(18,0) NOT NULL, PrezzoUnitario decimal(18,2) NULL, AliquotaIva decimal(18,2) NULL, TraIva int NOT NULL, idProgetto int NOT NULL, IdSede int NOT NULL, IdConto int NOT NULL, QuotaDeduzione float NOT NULL, TassoCambio float NOT NULL, IdNotaDettaglio decimal(18,0) NOT NULL)")
        Azienda.Sql(s, "insert into NotaDettaglio values (1, @p0, 10, 0, 0, 10000002, 2, 100, 100, 1, 0), (2, @p0, 20, 0, 0, 10000002, 2, 100, 100, 1, 0)", Nota)
        Azienda.Sql(Ditta.Db, "insert into NotaDettaglio (IdNota, PrezzoUnitario, idProgetto, IdSede, IdConto, IdNotaDettaglio) values (@p0, 99, 10000001, 1, 100, 0)", Altra)
        Azienda.Sql("master", "CREATE DATABASE [" & s & "Vuota]")
        Importa("Import_NotaDettaglio", s, s & "Vuota")
        Dim r = Azienda.Sql(Ditta.Db, "select IdNota, PrezzoUnitario from NotaDettaglio order by IdNota, PrezzoUnitario")
        Assert.Equal({Nota & ":10", Nota & ":20", Altra & ":99"}, r.Rows.Cast(Of DataRow).Select(Function(x) CDec(x(0)) & ":" & CInt(x(1))))
    End Sub
End Class
