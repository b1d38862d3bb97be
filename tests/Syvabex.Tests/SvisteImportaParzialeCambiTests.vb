' Two tests drive the ImportaParziale form's rate pages against the company database. Each seeds
' currencies, a project and rates, backs the company up and restores it as this computer's synchro
' database (CogeDatiSynchro plus the PC name), points StringaSynchro at it, loads the form,
' selects a tab page and raises its OnEnter. The first reads the error flags left in the TempCambi
' work table. The second clicks ButtonRates and reads CambiFissi. The backup comes after seeding,
' so both sides hold the same rows, and only edits made to the synchro copy afterwards make the
' office differ.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in 005's own copy of the import from an office (ImportaParziale).
''' </summary>
Public Class SvisteImportaParzialeCambiTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Rates to euro's page (TabPage3): a project that takes its rates at the report date
    ''' (UseDReport, not UseDDoc), whose only entry is reported before its first rate, is flagged
    ''' on both sides (ErrField, ErrHq).</summary>
    <Fact>
    Public Sub UnProgettoADataReportSenzaCambioEMarcato()
        ' The rate's period, passed at the next call but one, is 1 to 30 April 2024, for currency
        ' 1002, project 10000002 and office 2.
        Const Cambio = "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (1002, @p0, @p1, 140, 10000002, 2)"
        Azienda.Sql(Ditta.Db, "insert into valute (Id, Descrizione) values (1002, @p0)", "KES")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, IdWhat, UseDReport, UseDDoc) values (10000002, @p0, 2, 3, 1, 0)", "Pozzi Kenya")
        Azienda.Sql(Ditta.Db, Cambio, New Date(2024, 4, 1), New Date(2024, 4, 30))
        ' Reported and dated 15 March, invoiced 15 April. The invoice date lies inside the rate's
        ' period, so only the report date the project uses leaves the entry before the first rate.
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, DataFattura, DataReport, IdConto, IdValuta, IdProgetto, idprogettorendiconto, IdSede, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi) values (1, @p0, @p1, @p0, 100, 1002, 10000002, 10000002, 2, 10, 0, 1400, 0)", New Date(2024, 3, 15), New Date(2024, 4, 15))
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim sy = "CogeDatiSynchro" & pc
        ' The backup is taken after the seeding, so the synchro copy also holds the rate and the
        ' entry, and each side lacks a rate for it.
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak' WITH REPLACE")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = New Date(2023, 12, 31)
        Dim f = Azienda.Maschera("ImportaParziale")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Dim pagina = Azienda.Controllo(Of TabPage)(f, "TabPage3")
        ' The page is selected before its OnEnter is raised directly.
        CType(pagina.Parent, TabControl).SelectedTab = pagina
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        Dim r = Azienda.Sql(Ditta.Db, "select ErrField, ErrHq from [TempCambi" & pc & "] where IdProgetto = 10000002")
        ' Exactly one work row is expected for the project, with both columns true.
        Assert.Equal({True, True}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CBool(v)))
    End Sub

    ''' <summary>Fixed rates' page (TabPage2): ButtonRates drops the fixed rates held for the project
    ''' the office ticks (FieldPrev) and brings the office's for the same month in their place.</summary>
    <Fact>
    Public Sub ICambiFissiDelProgettoSonoQuelliDellaSede()
        Azienda.Sql(Ditta.Db, "insert into valute (Id, Descrizione) values (9201, @p0), (1001, @p1)", "UGX", "EUR")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, IdWhat, FieldPrev, UseDReport, UseDDoc) values (92000001, @p0, 2, 7, 1, 0, 0)", "Pozzi Uganda")
        Azienda.Sql(Ditta.Db, "insert into CambiFissi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdValutaReport) values (9201, @p0, @p1, 140, 92000001, 1001)", New Date(2024, 4, 1), New Date(2024, 4, 30))
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak' WITH REPLACE")
        ' The office's copy now holds 150 where the company holds 140, so the result shows whose
        ' rate was kept.
        Azienda.Sql(sy, "update CambiFissi set Tasso = 150 where IdProgetto = 92000001")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Dim f = Azienda.Maschera("ImportaParziale")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Dim pagina = Azienda.Controllo(Of TabPage)(f, "TabPage2")
        CType(pagina.Parent, TabControl).SelectedTab = pagina
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        ' DialogResult.Yes is handed to ModaliChiuse with the click.
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "ButtonRates").PerformClick(), DialogResult.Yes)
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso from CambiFissi where IdProgetto = 92000001")
        ' A single row of 150 shows that the 140 rate was dropped, not kept beside the office's.
        Assert.Equal({150}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub
End Class
