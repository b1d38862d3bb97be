Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips: a project renamed onto another project's name, and an income entry
''' saved with a required field still unset.
''' </summary>
Public Class SvisteProgettiProventiPartnerTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
        Azienda.Campo("ApriDbSede", "Errore") = False
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>
    ''' An existing project whose number is changed so that its name becomes another project's
    ''' name: only the other project matches, and the duplicate must still be told.
    ''' </summary>
    <Fact>
    Public Sub UnProgettoRinominatoComeUnAltroAvvisaDelDoppione()
        Azienda.Sql(Ditta.Db, "INSERT INTO Finanziatore (IdFinanziatore, Finanziatore, Type) VALUES (41, @p0, @p1)", "Unione Europea", "UE")
        Azienda.Sql(Ditta.Db, "INSERT INTO progetti (id, idFinanziatore, Type, number, titolobreve, Description, chiuso) VALUES (10000041, 41, 'UE', '1', 'Uno', 'UE_1', 0), (10000042, 41, 'UE', '2', 'Due', 'UE_2', 0)")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000041.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "project", True))
        Dim p = Azienda.Maschera("Project")
        Assert.Equal("UE_1", Ctl(Of TextBox)(p, "Description").Text)
        Dim finanziatore = Ctl(Of ComboBox)(p, "DcFinanziatore")
        finanziatore.SelectedValue = 41
        Azienda.Evento(finanziatore, "OnSelectionChangeCommitted", EventArgs.Empty)
        Ctl(Of TextBox)(p, "Number").Text = "2"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Evento(Ctl(Of TextBox)(p, "Number"), "OnLeave", EventArgs.Empty))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WarnNrContrattoProgetto")), messaggi)
    End Sub

    ''' <summary>
    ''' Saving an income entry before its account, office and currency are chosen saves nothing,
    ''' and the text the user typed stays on screen.
    ''' </summary>
    <Fact>
    Public Sub UnProventoIncompletoNonPerdeIlTestoScritto()
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ProventiPartnerPFin", True))
        Dim f = Azienda.Maschera("ProventiPartnerPFin")
        Ctl(Of TextBox)(f, "Descrizione").Text = "Quota partner"
        Ctl(Of TextBox)(f, "Importo").Text = "100,00"
        Azienda.ModaliChiuse(Sub() Ctl(Of Button)(f, "Command1").PerformClick())
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "SELECT * FROM ProventiPartners").Rows.Count)
        Assert.Equal("Quota partner", Ctl(Of TextBox)(f, "Descrizione").Text)
        Assert.Equal("100,00", Ctl(Of TextBox)(f, "Importo").Text)
    End Sub
End Class
