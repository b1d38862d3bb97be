Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The forms of 007 whose designer was missing (issue 11), opened from the menu that opens them in
''' the program, on a company made on the stand-in: the import of a synchronisation copy
''' (Avvio_importa > ImportaParziale), the language of the chart of accounts (Avvio_utilities >
''' Dialog), the budgets menu (Avvio_1 > Avvio_budget).
''' </summary>
Public Class MaschereSenzaDesignerTests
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
    End Sub

    ''' <summary>Lets the forms just shown run their Shown and Activated handlers.</summary>
    Private Shared Sub Attendi()
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
    End Sub

    Private Shared Function Clic(maschera As String, pulsante As String) As List(Of String)
        Dim f = Azienda.Maschera(maschera)
        Return Azienda.ModaliChiuse(Sub()
                                        CType(f.Controls.Find(pulsante, True)(0), Button).PerformClick()
                                        Attendi()
                                    End Sub)
    End Function

    Private Shared Function Apri(maschera As String) As List(Of String)
        Return Azienda.ModaliChiuse(Sub()
                                        Azienda.Chiama("TreatForms", "LoadForm", maschera, True)
                                        Attendi()
                                    End Sub)
    End Function

    ''' <summary>The synchronisation copy Avvio_importa reads: a company database of office 2 made
    ''' at office <paramref name="origine"/>, holding one country.</summary>
    Private Function CopiaSynchro(origine As Integer) As String
        Dim nome = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql("master", "IF EXISTS (SELECT name FROM sysdatabases WHERE name = @p0) DROP DATABASE [" & nome & "]", nome)
        Azienda.Sql("master", "CREATE DATABASE [" & nome & "]")
        Azienda.ModaliChiuse(
            Sub()
                Dim cnSynchro = Azienda.Campo("ModuliUniversali", "cn_Synchro")
                If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
                CallByName(cnSynchro, "Open", CallType.Method, Azienda.Campo("ApriDbSede", "ConnServer") & "database=" & nome)
                Azienda.Chiama("CreaTabelle_14", "Sp_CreaTabelle", nome)
                CallByName(cnSynchro, "Close", CallType.Method)
            End Sub)
        Azienda.Sql(nome, "INSERT INTO sede (IdSede, Città, IdStato, Id_Source) VALUES (2, @p0, 1, @p1)", "Kampala", origine)
        Azienda.Sql(nome, "INSERT INTO stati (DescStato, IsoValuta, idSedeLocale) VALUES (@p0, @p1, 2)", "Uganda", "UGX")
        Return nome
    End Function

    ''' <summary>The test's company as a field office (office 2) for the length of a job.</summary>
    Private Sub ComeSede(lavoro As Action)
        Azienda.Sql(Ditta.Db, "UPDATE sede SET IdSede = 2")
        Try
            lavoro()
        Finally
            Azienda.Sql(Ditta.Db, "UPDATE sede SET IdSede = 1")
            Azienda.Chiama("Identificasede", "IdSedeGlobal")
        End Try
    End Sub

    <Fact>
    Public Sub LaCopiaDiSincronizzazioneSiApreInImportaParzialeCheImportaStatiECitta()
        ComeSede(
            Sub()
                CopiaSynchro(1)
                Apri("Avvio_importa")
                Dim messaggi = Clic("Avvio_importa", "Command9")
                Assert.True(Azienda.Visibile("ImportaParziale"), String.Join("|", messaggi))
                Assert.Empty(Azienda.Sql(Ditta.Db, "SELECT * FROM stati WHERE DescStato = @p0", "Uganda").Rows)
                messaggi = Clic("ImportaParziale", "Command7")
                Assert.Contains("Importo Stati e Città ? ", messaggi)
                Dim stato = Azienda.Sql(Ditta.Db, "SELECT IsoValuta FROM stati WHERE DescStato = @p0", "Uganda")
                Assert.Equal("UGX", CStr(Assert.Single(stato.Rows)(0)))
            End Sub)
    End Sub

    <Fact>
    Public Sub UnaCopiaFattaDallaSedeCheImportaVieneRifiutata()
        ComeSede(
            Sub()
                CopiaSynchro(2)
                Apri("Avvio_importa")
                Dim messaggi = Clic("Avvio_importa", "Command9")
                Assert.Contains(messaggi, Function(m) m.Contains("Il Db è stato generato dalla sede che importa"))
                Assert.False(Azienda.Visibile("ImportaParziale"))
            End Sub)
    End Sub

    <Fact>
    Public Sub DalleUtilitaLaTraduzioneIngleseRinominaIlPianoDeiConti()
        Azienda.Sql(Ditta.Db, "DELETE FROM gruppicoge WHERE BudgetItem = @p0", "ZZ1.01.001")
        Azienda.Sql(Ditta.Db, "INSERT INTO gruppicoge (category, BudgetItem, Dettagli, Gruppi) VALUES ('A', @p0, @p1, @p2)", "ZZ1.01.001", "Stipendi", "Personale")
        Azienda.Sql(Ditta.Db, "INSERT INTO dizionario (NomeTabella, budgetitem, Italiano, Inglese) VALUES ('GruppiCoge', @p0, @p1, @p2)", "ZZ1.01.001", "Stipendi", "Salaries")
        Azienda.Sql(Ditta.Db, "INSERT INTO dizionario (NomeTabella, budgetitem, Italiano, Inglese) VALUES ('GruppiCogeMastro', @p0, @p1, @p2)", "ZZ1", "Personale", "Staff")
        Apri("Avvio_utilities")
        Dim apertura = Clic("Avvio_utilities", "Command37")
        Assert.True(Azienda.Visibile("Dialog"), String.Join("|", apertura))
        Dim messaggi = Clic("Dialog", "Command2")
        Assert.Contains("Vuoi caricare la traduzione in inglese?", messaggi)
        Dim conto = Azienda.Sql(Ditta.Db, "SELECT Dettagli, Gruppi FROM gruppicoge WHERE BudgetItem = @p0", "ZZ1.01.001").Rows(0)
        Assert.Equal("Salaries", CStr(conto("Dettagli")))
        Assert.Equal("Staff", CStr(conto("Gruppi")))
    End Sub
End Class
