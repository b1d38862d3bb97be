Imports Xunit

''' <summary>
''' Slips in the shared helpers of 002 (ModuliUniversali), through the module's own code on a
''' company opened as the splash opens it: a value quoted for a statement (Controlla_dati) and the
''' company's connection (Apri_Cs).
''' </summary>
<Collection("Programma")>
Public Class SvisteModuliUniversaliTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda()

    ''' <summary>Controlla_dati: a value with an apostrophe, quoted by it into a statement run by
    ''' EseguiSqlComm, is stored as typed.</summary>
    <Fact>
    Public Sub UnValoreConApostrofoVieneScritto()
        Dim valore = "Costa d'Avorio"
        EseguiSqlComm("INSERT INTO stati (DescStato) VALUES ('" & ModuliUniversali.Controlla_dati(valore) & "')")
        Assert.Equal({"Costa d'Avorio"}, Sql(Ditta, "SELECT DescStato FROM stati").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    ''' <summary>Apri_Cs: when the company's database does not open (here it is missing from the
    ''' server), the call returns with cs closed instead of trying again for ever.</summary>
    <Fact>
    Public Sub UnDatabaseCheNonSiApreNonBloccaApriCs()
        Dim db = ApriDbSede.Nome_Db
        ApriDbSede.Nome_Db = "TortaRelMancante"
        Dim lavoro As New Threading.Thread(Sub() Apri_Cs()) With {.IsBackground = True}
        Try
            lavoro.Start()
            Assert.True(lavoro.Join(60000))
            Assert.Equal(ConnectionState.Closed, cs.State)
        Finally
            ApriDbSede.Nome_Db = db
        End Try
    End Sub
End Class
