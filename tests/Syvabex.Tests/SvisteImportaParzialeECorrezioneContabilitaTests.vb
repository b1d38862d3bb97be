Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in 005's jobs: the import of a branch's projects (ImportaParziale, opened as
''' the import menu opens it once the branch's backup is restored as CogeDatiSynchro + computer) and
''' the journal correction (Correzione_contabilità).
''' </summary>
Public Class SvisteImportaParzialeECorrezioneContabilitaTests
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
        Azienda.Sql("master", "RESTORE DATABASE [" & synchro & "] FROM DISK = 'C:\coge\Backup\Loco.bak' WITH REPLACE")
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

    ''' <summary>Correzione contabilità (Avvio_contabilita's Command8): a transaction picked in the
    ''' list and corrected (Command1) opens in M_Partitadoppia_errori, not the company chooser.</summary>
    <Fact>
    Public Sub UnaRegistrazioneDaCorreggereSiApre()
        Azienda.Sql(Ditta.Db, "insert into elencosedi (Città) values (@p0)", "Roma")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) values (10000001, @p0, 1, 0, 1001)", "ONG")
        For Each conto In {100, 110}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, IdProgetto, IdMastro) values (@p0, @p1, 10000001, 3)", conto, "Banca " & conto)
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (700, 1, @p0, @p0, @p1, 10000001, 10000001, 1001, 50, 0, @p2, 1, 1)", New Date(2024, 3, 20), conto, "Giro banche")
        Next
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Progetta") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_contabilita", True))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_contabilita"), "Command8").PerformClick())
        Dim f = Azienda.Maschera("Correzione_contabilità")
        Azienda.Controllo(Of TextBox)(f, "Text1").Text = "700"
        Dim sede = Azienda.Controllo(Of ComboBox)(f, "DataCombo1")
        sede.SelectedValue = 1
        Azienda.Evento(sede, "OnSelectionChangeCommitted", EventArgs.Empty)
        Dim g = Azienda.Controllo(Of DataGridView)(f, "DataGrid1")
        g.CurrentCell = g.Rows(0).Cells(0)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command1").PerformClick())
        Assert.Empty(messaggi)
        Assert.True(Azienda.Visibile("M_Partitadoppia_errori"))
        Assert.False(Azienda.Visibile("Avvio_Azienda"))
    End Sub
End Class
