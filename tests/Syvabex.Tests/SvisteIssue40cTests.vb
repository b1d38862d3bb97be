Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 40 in 005's jobs: the import of a branch's projects (ImportaParziale, opened as
''' the import menu opens it once the branch's backup is restored as CogeDatiSynchro + computer).
''' </summary>
Public Class SvisteIssue40cTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>ImportaParziale's Command10 (budgets from the branch, which imports its projects
    ''' first): a project whose reports the branch has not locked keeps the date up to which the head
    ''' office locked them.</summary>
    <Fact>
    Public Sub UnProgettoSenzaBloccoNelLocoTieneIlBloccoDellaSede()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, idSedeLocale, Chiuso, IdValutaReport, DateReportLocked) values (20000001, @p0, 2, 2, 0, 1001, @p1)", "Pozzi", New Date(2023, 12, 31))
        Dim synchro = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = 'C:\coge\Backup\Loco.bak'")
        Azienda.Sql("master", "RESTORE DATABASE [" & synchro & "] FROM DISK = 'C:\coge\Backup\Loco.bak'")
        Azienda.Sql(synchro, "update progetti set DateReportLocked = NULL")
        ' What Avvio_importa's Command9 reads from the restored database before it opens ImportaParziale.
        Azienda.Campo("Variabili", "IdSource") = 2
        Azienda.Campo("VariabiliComuni", "Id_sede") = 1
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & synchro
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("ImportaParziale"), "Command10").PerformClick(), DialogResult.Yes)
        Assert.DoesNotContain("Conversion from type 'Field' to type 'Date' is not valid.", messaggi)
        Assert.Equal(New Date(2023, 12, 31), CDate(Azienda.Sql(Ditta.Db, "select DateReportLocked from progetti where ID = 20000001").Rows(0)(0)))
    End Sub
End Class
