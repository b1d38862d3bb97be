Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the balances of Avvia_Bilanci: the trial balance's view, the project
''' balance of one office, the detail views of a coordination and the start date's Enter key.
''' </summary>
Public Class SvisteAvviaBilanciVisteEDateTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Sql(ditta.Db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 4, 2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 4)", "Oneri")
    End Sub

    ''' <summary>A cost of the year 2024 on a new account of mastro 4, booked to the office given.</summary>
    Private Sub Spesa(numero As Integer, conto As Integer, gruppo As Integer, progetto As Integer, sede As Integer, euro As Integer)
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p1, @p1, @p2, @p3, 'E.70', 4, 1)", conto, "E.70." & conto, progetto, gruppo)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, @p4, @p4, 1001, @p5, 0, @p5, 0, @p6, @p7, @p7)", numero, New Date(2024, 5, 10), conto, gruppo, progetto, euro, "Spesa " & numero, sede)
    End Sub

    ''' <summary>Trial balance (Command66) of 2024: the Kenya project's cost of 100 and the
    ''' organisation's own cost of 100, in one group and with no area, are both in the view
    ''' EstrazioneBilancioDonor, 200 in all (UNION kept one of the two equal rows).</summary>
    <Fact>
    Public Sub IlBilancioDiVerificaTieneDueSaldiUguali()
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (7001, 'E.70', @p0, '4', 4)", "Spese 70")
        Spesa(7001, 7001, 7001, 10000002, 2, 100)
        Spesa(7002, 7002, 7001, 10000001, 1, 100)
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Clic(f, "Command66")
        Assert.Equal(200D, CDec(Azienda.Sql(Ditta.Db, "select sum(Saldo) from EstrazioneBilancioDonor where IdGruppi = 'E.70'").Rows(0)(0)))
    End Sub

    ''' <summary>Project balance (Command56) of the Kenya project for the Nairobi office: the view
    ''' EstrazioneBilancioProgetto is made and holds the project's cost of 80 booked to Nairobi
    ''' (the office was put in the WHERE as a column, and the view was not made).</summary>
    <Fact>
    Public Sub IlBilancioDelProgettoDiUnaSedeHaLaSuaVista()
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (7101, 'E.71', @p0, '4', 4)", "Spese 71")
        Azienda.Sql(Ditta.Db, "insert into GruppiCogeRiclCee (IDMacroContiCoge, IdCodice, Conto) values (4, 'E.71', @p0)", "Oneri 71")
        Spesa(7101, 7101, 7101, 10000002, 2, 80)
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        Scegli(f, "DataSede", 2)
        Clic(f, "Command56")
        Assert.Equal(80D, CDec(Azienda.Sql(Ditta.Db, "select sum(Saldo) from EstrazioneBilancioProgetto where IdGruppi = 'E.71'").Rows(0)(0)))
    End Sub

    ''' <summary>Enter on the start date while the end date holds a mistyped date: the start date
    ''' is taken, with no invalid-cast error from the end date.</summary>
    <Fact>
    Public Sub InvioSullInizioConUnaFineSbagliataNonDaErrore()
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataFine").Text = "31/13/2024"
        Dim inizio = Controllo(f, "DataInizio")
        inizio.Text = "01/01/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(inizio, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("01/01/2024", inizio.Text)
    End Sub

    ''' <summary>Detail in currency (Command89) of Roma's coordination, with a project and no office
    ''' chosen: the views EstrazioneDettaglioProgettoCompl and EstrazioneDettaglioStampa are made
    ''' and hold the cost of Nairobi, a branch of Roma's area (their filter named the areas' table
    ''' without joining it, and no view was left).</summary>
    <Fact>
    Public Sub IlDettaglioDiUnCoordinamentoHaLeSueViste()
        Azienda.Sql(Ditta.Db, "insert into AreeGeografiche (IdAreaGeo, Descrizione, IdSedePrincipale, IdSede) select 1, @p0, 1, IdSede from elencosedi where not exists (select 1 from AreeGeografiche)", "Africa Est")
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (7201, 'E.72', @p0, '4', 4)", "Spese 72")
        Spesa(7201, 7201, 7201, 10000002, 2, 90)
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        Scegli(f, "DCCoord", 1)
        Scegli(f, "DCValute", 1001)
        Assert.Empty(Clic(f, "Command89"))
        For Each vista In {"EstrazioneDettaglioProgettoCompl", "EstrazioneDettaglioStampa"}
            Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from " & vista & " where Description = 'Spesa 7201'").Rows(0)(0)))
        Next
    End Sub
End Class
