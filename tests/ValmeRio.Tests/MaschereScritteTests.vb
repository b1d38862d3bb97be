' Opens program forms by name through TreatForms.LoadForm, fills their controls, presses the main
' button and reads the outcome back from the company database. The constructor reopens the fixture
' company for each test and Dispose closes every form, so each test starts from no open form. Ctl,
' Scegli and Clic reach controls by name and run a user's choice or click, with message boxes
' closed by ModaliChiuse; tests that assert on messages call ModaliChiuse directly to keep the
' texts. Each test inserts the funders, offices, currencies or accounts it needs, and those rows
' stay in the shared database for the tests after it.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The forms whose designer was written from their code: each opened as the program opens it
''' (TreatForms.LoadForm by name, or the form that calls it), its main button pressed, the result
''' read back from the company database.
''' </summary>
Public Class MaschereScritteTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        ' Nothing is seeded here; each test inserts its own rows.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
        ' A refused save leaves the program's error flag set, which the splash reads at the next start.
        Azienda.Campo("ApriDbSede", "Errore") = False
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, nome As String) As T
        ' Throws when the name is absent or the control is not of type T.
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>Picks a combo's item by its value and commits it, as a user's choice does.</summary>
    Private Shared Sub Scegli(f As Form, combo As String, valore As Object)
        Dim c = Ctl(Of ComboBox)(f, combo)
        c.SelectedValue = valore
        ' Setting SelectedValue in code does not raise SelectionChangeCommitted, so it is raised
        ' to run the form's handler.
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    Private Shared Sub Clic(f As Form, bottone As String)
        ' The closed messages are dropped; tests that check them call ModaliChiuse themselves.
        Azienda.ModaliChiuse(Sub() Ctl(Of Button)(f, bottone).PerformClick())
    End Sub

    <Fact>
    Public Sub UnProgettoNuovoSiSalvaESiRivedeDalMenu()
        Azienda.Sql(Ditta.Db, "INSERT INTO Finanziatore (IdFinanziatore, Finanziatore, Type) VALUES (7, @p0, @p1)", "Unione Europea", "UE")
        Azienda.Sql(Ditta.Db, "INSERT INTO AreeBilanci (IdAreaBil, Descrizione) VALUES (2, @p0)", "Progetti")
        Azienda.Sql(Ditta.Db, "INSERT INTO elencosedi (Città, IdStato) VALUES (@p0, 1)", "Addis Abeba")
        Dim sede = CInt(Azienda.Sql(Ditta.Db, "SELECT IdSede FROM elencosedi WHERE Città = @p0", "Addis Abeba").Rows(0)(0))
        ' Id_Progetto 0 opens the form for a new project; later the saved id reopens the same one.
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "project", True))
        Dim p = Azienda.Maschera("Project")
        Assert.True(Azienda.Visibile("Project"))
        Scegli(p, "DcFinanziatore", 7)
        ' Choosing funder 7 fills tipo with that funder's Type, "UE".
        Assert.Equal("UE", Ctl(Of TextBox)(p, "tipo").Text)
        Scegli(p, "DcAreaBil", 2)
        Scegli(p, "DataCombo1", sede)
        Ctl(Of TextBox)(p, "Number").Text = "P-01"
        Ctl(Of TextBox)(p, "Description").Text = "PozziEtiopia"
        Ctl(Of TextBox)(p, "Titolobreve").Text = "Pozzi"
        Ctl(Of TextBox)(p, "Iddatestart").Text = "01/01/2024"
        Ctl(Of TextBox)(p, "Iddateend").Text = "31/12/2025"
        Ctl(Of TextBox)(p, "IdDateProroga").Text = "31/12/2025"
        Ctl(Of TextBox)(p, "Report").Text = "6"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Ctl(Of Button)(p, "Command1").PerformClick())
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT id, titolobreve, IdFinanziatore, idsede FROM progetti WHERE number = @p0", "P-01")
        ' The messages of the save become the failure text when no single project was written.
        Assert.True(righe.Rows.Count = 1, String.Join("|", messaggi))
        Assert.Equal("Pozzi", CStr(righe.Rows(0)("titolobreve")))
        Assert.Equal(7, CInt(righe.Rows(0)("IdFinanziatore")))
        Assert.Equal(sede, CInt(righe.Rows(0)("idsede")))
        ' The project's budget table, named after its description.
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "SELECT * FROM PozziEtiopia").Rows.Count)

        Azienda.ChiudiForm()
        ' The form is closed and reopened on the saved id, proving it reads back what Command1
        ' stored.
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = CDbl(righe.Rows(0)("id"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "project", True))
        p = Azienda.Maschera("Project")
        Assert.Equal("PozziEtiopia", Ctl(Of TextBox)(p, "Description").Text)
        ' The combos show descriptions, not the stored ids 7 and 2.
        Assert.Equal("Unione Europea", Ctl(Of ComboBox)(p, "DcFinanziatore").Text)
        Assert.Equal("Progetti", Ctl(Of ComboBox)(p, "DcAreaBil").Text)
    End Sub

    <Fact>
    Public Sub UnPagamentoSiRegistraConLeSueContropartite()
        Azienda.Sql(Ditta.Db, "INSERT INTO valute (Id, Descrizione) VALUES (1001, @p0)", "Euro")
        Azienda.Sql(Ditta.Db, "INSERT INTO elencosedi (Città, IdStato) VALUES (@p0, 1)", "Maputo")
        Dim sede = CInt(Azienda.Sql(Ditta.Db, "SELECT IdSede FROM elencosedi WHERE Città = @p0", "Maputo").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "INSERT INTO progetti (id, titolobreve, Description, idsede, IdValutaReport, chiuso, iddatestart, iddateend) VALUES (10000002, @p0, @p1, @p2, 1001, 0, '2020-01-01', '2030-12-31')", "Scuole", "ScuoleMaputo", sede)
        ' Cash 501 sits on project 10000001 and material 502 on project 10000002, both inserted in
        ' one statement.
        Azienda.Sql(Ditta.Db, "INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdGruppoCoge, IdMastro) VALUES (501, @p0, '1.1', 10000001, 11, 1), (502, @p1, '5.1', 10000002, 52, 5)", "Cassa", "Materiale")
        ' The views that a user's login builds (About), the schedules' among them.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        ' The payment form's Command1 opens the counterpart form S_Partitadoppia_D, which takes
        ' the payment's date.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "S_Partita_doppia_Avere", True))
        Dim pagamento = Azienda.Maschera("S_Partita_doppia_Avere")
        Scegli(pagamento, "DcProgetto", 10000002)
        ' The account combo is entered before the choice, as a user reaching it would.
        Azienda.Evento(Ctl(Of ComboBox)(pagamento, "DCBItem"), "OnEnter", EventArgs.Empty)
        Scegli(pagamento, "DCBItem", 501)
        Dim messaggi = Azienda.ModaliChiuse(Sub() Ctl(Of Button)(pagamento, "Command1").PerformClick())
        Assert.True(Azienda.Visibile("S_Partitadoppia_D"), String.Join("|", messaggi))
        Dim contropartite = Azienda.Maschera("S_Partitadoppia_D")
        Assert.Equal(Ctl(Of TextBox)(pagamento, "Data").Text, Ctl(Of TextBox)(contropartite, "Data").Text)
        Azienda.Evento(Ctl(Of ComboBox)(contropartite, "DCBItem"), "OnEnter", EventArgs.Empty)
        Scegli(contropartite, "DCBItem", 502)
        Scegli(contropartite, "DataCombo4", 1001)
        Ctl(Of TextBox)(contropartite, "Description").Text = "Quaderni"
        ' The amount is typed with a decimal comma, in both fields as the form has them.
        Ctl(Of TextBox)(contropartite, "account").Text = "150,00"
        Ctl(Of TextBox)(contropartite, "accountE").Text = "150,00"
        messaggi = Azienda.ModaliChiuse(Sub() Ctl(Of Button)(contropartite, "Command1").PerformClick())
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT idconto, eurodepositi, europrelievi, numerotransazione FROM partitadoppia ORDER BY idconto")
        ' Two rows hold only while no other test of this class writes ledger rows into the shared
        ' database.
        Assert.True(righe.Rows.Count = 2, String.Join("|", messaggi))
        Assert.Equal(501, CInt(righe.Rows(0)("idconto")))
        Assert.Equal(150D, CDec(righe.Rows(0)("europrelievi")))
        Assert.Equal(502, CInt(righe.Rows(1)("idconto")))
        Assert.Equal(150D, CDec(righe.Rows(1)("eurodepositi")))
        ' Payment and counterpart must share one transaction number.
        Assert.Equal(righe.Rows(0)("numerotransazione"), righe.Rows(1)("numerotransazione"))
    End Sub

    <Fact>
    Public Sub UnProgettoSenzaLineaFinanziariaNonSiSalva()
        Azienda.Sql(Ditta.Db, "INSERT INTO AreeBilanci (IdAreaBil, Descrizione) VALUES (3, @p0)", "Sedi")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "project", True))
        Dim p = Azienda.Maschera("Project")
        Scegli(p, "DcAreaBil", 3)
        Ctl(Of TextBox)(p, "Number").Text = "P-02"
        Ctl(Of TextBox)(p, "Description").Text = "SenzaDonor"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Ctl(Of Button)(p, "Command1").PerformClick())
        ' A project with no funder is refused with exactly one message, S_NonCompleto.
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonCompleto"))}, messaggi)
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "SELECT id FROM progetti WHERE number = @p0", "P-02").Rows.Count)
    End Sub

    <Fact>
    Public Sub IPercipientiSiApronoConLeLoroTabelleDiLavoroENonRegistranoSenzaImporto()
        ' Loading PercipientiInserimento shows the form named PercipientiInserimento_14.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "PercipientiInserimento", True))
        Assert.True(Azienda.Visibile("PercipientiInserimento_14"))
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        ' The per-computer detail table is named after the machine and must exist empty when the
        ' form opens; brackets keep the name usable as one identifier.
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "SELECT * FROM [Percipientidettaglio" & pc & "]").Rows.Count)
        Dim f = Azienda.Maschera("PercipientiInserimento_14")
        Dim prima = Azienda.Sql(Ditta.Db, "SELECT * FROM partitadoppia").Rows.Count
        Dim messaggi = Azienda.ModaliChiuse(Sub() Ctl(Of Button)(f, "Command2").PerformClick())
        ' Registering with no amount gives only S_NoRcd and leaves the ledger's row count as
        ' before.
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NoRcd"))}, messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "SELECT * FROM partitadoppia").Rows.Count)
    End Sub
End Class
