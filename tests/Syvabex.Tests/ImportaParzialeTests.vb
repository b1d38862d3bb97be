Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The partial import ImportaParziale, opened by name as 005's import menu (Avvio_importa's
''' Command9) opens it once the branch's backup is restored.
''' </summary>
Public Class ImportaParzialeTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>The form holds the import buttons its code handles; ticking "Project Dates - Loco
    ''' prevails" (CheckBox1) saves the branch's preference in ProgettiPrevalenza.</summary>
    <Fact>
    Public Sub LaMascheraHaIPulsantiESalvaLaPrevalenzaDelLoco()
        ' The branch id Avvio_importa reads from the restored database's sede.
        Azienda.Campo("Variabili", "IdSource") = 2
        ' Looked at before it shows: without its controls the Shown handler never returns.
        Dim f = Azienda.Maschera("ImportaParziale")
        For Each p In {"Command10", "Command11", "Command1", "Command2", "Command9", "Button1", "Button2", "Button3", "ButtonKind", "Button5", "ButtonRates", "Button6", "Button7"}
            Assert.True(f.Controls.Find(p, True).Length = 1, p)
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Assert.True(Azienda.Visibile("ImportaParziale"))
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of CheckBox)(f, "CheckBox1"), "OnClick", EventArgs.Empty))
        Dim righe = Azienda.Sql(Ditta.Db, "select idSede, PrevaleLoco from ProgettiPrevalenza")
        Assert.Equal(1, righe.Rows.Count)
        Assert.Equal(2, CInt(righe.Rows(0)("idSede")))
        Assert.True(CBool(righe.Rows(0)("PrevaleLoco")))
    End Sub

    ''' <summary>Rates to euro's page (TabPage3), the office's backup restored as this computer's
    ''' synchro database: Button6 replaces the rates of the project the office ticks (FieldPrev) with
    ''' the office's.</summary>
    <Fact>
    Public Sub ICambiInEuroDelProgettoSonoQuelliDellaSede()
        Const Cambio = "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (1002, @p0, @p1, @p2, 10000002, 2)"
        Azienda.Sql(Ditta.Db, "insert into valute (Id, Descrizione) values (1002, @p0)", "KES")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, IdWhat, FieldPrev) values (10000002, @p0, 2, 3, 1)", "Pozzi Kenya")
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak' WITH REPLACE")
        Azienda.Sql(sy, Cambio, New Date(2024, 4, 1), New Date(2024, 4, 30), 150)
        Azienda.Sql(Ditta.Db, Cambio, New Date(2024, 3, 1), New Date(2024, 3, 31), 140)
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = New Date(2023, 12, 31)
        Dim f = Azienda.Maschera("ImportaParziale")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Dim pagina = Azienda.Controllo(Of TabPage)(f, "TabPage3")
        CType(pagina.Parent, TabControl).SelectedTab = pagina
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Button6").PerformClick())
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso from cambi where IdProgetto = 10000002")
        Assert.Equal({150}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Forecasts' import (Command1, Yes, the year 2024 typed in the InputBox) with the
    ''' office's backup restored as this computer's synchro database: the office's recovery of
    ''' charges of 2024 (account 610, office 2, 300 euro) reaches the books.</summary>
    <Fact>
    Public Sub IlRecuperoOneriDellaSedeArrivaConIPrevisionali()
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'C:\coge\Backup\" & Ditta.Db & ".bak' WITH REPLACE")
        Azienda.Sql(sy, "insert into ProgettiDettaglioRecuperi (IdContoOng, IdProgetto, IdContoProgetto, IdSede, Anno, Euro) values (610, 10000002, 700, 2, 2024, 300)")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Dim f = Azienda.Maschera("ImportaParziale")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        ' The year asked by the InputBox, typed and confirmed.
        Dim anno As New Timer With {.Interval = 300}
        AddHandler anno.Tick, Sub()
                                  For Each d In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.AcceptButton IsNot Nothing AndAlso x.GetType().Name <> "MessageBoxForm").ToList()
                                      d.Controls.OfType(Of TextBox)().Single().Text = "2024"
                                      d.AcceptButton.PerformClick()
                                  Next
                              End Sub
        anno.Start()
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command1").PerformClick(), DialogResult.Yes)
        Finally
            anno.Dispose()
        End Try
        Dim r = Azienda.Sql(Ditta.Db, "select IdContoOng, IdProgetto, IdSede, Euro from ProgettiDettaglioRecuperi where Anno = 2024")
        Assert.Equal({"610 10000002 2 300,00"}, r.Rows.Cast(Of DataRow).Select(Function(x) String.Join(" ", x.ItemArray.Select(Function(o) CStr(o)))))
    End Sub
End Class
