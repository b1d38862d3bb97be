Imports Xunit

''' <summary>
''' Slips in the balances form (Avvia_Bilanci): the branch balance's view, the
''' flows by donor and the donors' flows, also of a coordination, and the summary of the
''' flows in euro.
''' </summary>
Public Class SvisteAvviaBilanciFlussiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A cost of Nairobi (competence branch 2) in 2024 on the account of group B.&lt;gruppo&gt;
    ''' (expenditures), in euro and, when asked, in local currency as well.</summary>
    Private Sub Spesa(numero As Integer, progetto As Integer, gruppo As Integer, importo As Decimal, loco As Boolean)
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 4, 2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 4)", "Expenditures")
        Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro, BudgetItem, Dettagli) select @p0, @p1, @p2, 'C', 4, @p1, @p2 where not exists (select 1 from gruppicoge where IDGruppo = @p0)", gruppo, "B." & gruppo, "Materiali " & gruppo)
        Azienda.Sql(db, "insert into GruppiCogeRiclCee (IDMacroContiCoge, IdCodice) select 4, @p0 where not exists (select 1 from GruppiCogeRiclCee where IdCodice = @p0)", "B." & gruppo)
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) select @p0, @p1, @p2, @p2, 10000001, @p3, @p4, 4, 1 where not exists (select 1 from conti where IdConto = @p0)", gruppo * 100 + 1, "Materiali " & gruppo, "B." & gruppo & ".1", gruppo, "B." & gruppo)
        Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareBLoco, AvereBLoco, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 2, @p1, @p1, @p2, @p3, @p4, @p4, 1001, @p5, 0, @p5, 0, @p6, @p7, @p8, 2, 2)",
                    numero, New Date(2024, 5, 20), gruppo * 100 + 1, gruppo, progetto, importo, If(loco, CObj(importo), DBNull.Value), If(loco, CObj(0D), DBNull.Value), "Materiali")
    End Sub

    Private Function Bilanci() As Windows.Forms.Form
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataSede", 2)
        Return f
    End Function

    ''' <summary>Nairobi's balance by account (Command84) keeps both of two equal costs of one
    ''' group, one on a project and one on the NGO (the view's UNION merged the equal rows of its
    ''' first two parts, and one cost was lost).</summary>
    <Fact>
    Public Sub DueCostiUgualiDelBilancioDiSedeRestanoDue()
        Spesa(70001, 10000002, 70, 300, True)
        Spesa(70002, 10000001, 70, 300, True)
        Clic(Bilanci(), "Command84")
        Assert.Equal(600D, CDec(Azienda.Sql(Ditta.Db, "select sum(Saldo) from EstrazioneBilancioProgetto where IdGruppi = 'B.70'").Rows(0)(0)))
    End Sub

    ''' <summary>The flows by donor (Button6) of a donor whose name is too long for a sheet's give
    ''' that donor's sheet, its name cut to 31 characters (renaming the sheet failed and stopped the
    ''' export).</summary>
    <Fact>
    Public Sub IFlussiDiUnDonatoreDalNomeLungoHannoIlLoroFoglio()
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore) values (70, @p0)", "Fondazione Cassa di Risparmio di Firenze")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 70 where ID = 10000002")
        Spesa(70011, 10000002, 72, 80, True)
        Dim f = Bilanci()
        Scegli(f, "DCValute", 1001)
        Dim cartella = Salvando(Sub() Clic(f, "Button6"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "FinFlowsNairobi2024.xlsx"))
            Assert.Contains("Flows Fondazione Cassa di Rispa", libro.Worksheets.Select(Function(w) w.Name))
        End Using
    End Sub

    ''' <summary>The summary of the flows in euro (Command95) lists two cost groups entered in euro
    ''' only, each with its subtotal in the Balance column: 40 under the first (the groups were kept
    ''' by their local-currency balance, empty here, so none was listed; the subtotal named SOMMA and
    ''' read as an error).</summary>
    <Fact>
    Public Sub IlRiepilogoDeiFlussiInEuroHaIGruppiInSoloEuro()
        Spesa(70021, 10000002, 74, 40, False)
        Spesa(70022, 10000002, 75, 25, False)
        Dim cartella = Salvando(Sub() Clic(Bilanci(), "Command95"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "FinFlowsNairobi.xlsx"))
            Dim riga = libro.Worksheet("Resume").Column(1).CellsUsed().Single(Function(c) c.GetString() = "B.74").Address.RowNumber
            Assert.Equal(40.0, libro.Worksheet("Resume").Cell(riga + 1, 6).GetDouble())
        End Using
    End Sub

    ''' <summary>The flows by donor (Button6) of Roma's coordination, with a project and no branch
    ''' chosen, give the sheet of the donor of a cost of Nairobi, a branch of Roma's area (the
    ''' donors' query named the areas' table without joining it, and the export stopped).</summary>
    <Fact>
    Public Sub IFlussiDiUnCoordinamentoHannoIlFoglioDelDonatore()
        Azienda.Sql(Ditta.Db, "insert into AreeGeografiche (IdAreaGeo, Descrizione, IdSedePrincipale, IdSede) select 1, @p0, 1, IdSede from elencosedi where not exists (select 1 from AreeGeografiche)", "Africa Est")
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore) values (71, @p0)", "Fondazione Acqua")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdFinanziatore) values (10000071, @p0, 2, 0, 1001, 71)", "Acqua Nairobi")
        Spesa(70031, 10000071, 76, 50, True)
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000071)
        Scegli(f, "DCCoord", 1)
        Scegli(f, "DCValute", 1001)
        Dim cartella = Salvando(Sub() Clic(f, "Button6"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "FinFlowsAcqua Nairobi2024.xlsx"))
            Assert.Contains("Flows Fondazione Acqua", libro.Worksheets.Select(Function(w) w.Name))
        End Using
    End Sub

    ''' <summary>The donors' flows (Button7) of Roma's coordination, with a project and no branch
    ''' chosen, list the project of a cost of 60 of Nairobi, a branch of Roma's area, with its
    ''' donor and its expenditures (every statement named the areas' table without joining it, and
    ''' the sheet came out empty).</summary>
    <Fact>
    Public Sub IFlussiDeiDonatoriDiUnCoordinamentoHannoLeSpese()
        Azienda.Sql(Ditta.Db, "insert into AreeGeografiche (IdAreaGeo, Descrizione, IdSedePrincipale, IdSede) select 1, @p0, 1, IdSede from elencosedi where not exists (select 1 from AreeGeografiche)", "Africa Est")
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore) values (72, @p0)", "Fondazione Scuole")
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdFinanziatore) values (10000072, @p0, 2, 0, 1001, 72)", "Scuole Nairobi")
        Spesa(70041, 10000072, 77, 60, True)
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000072)
        Scegli(f, "DCCoord", 1)
        Dim messaggi As New List(Of String)
        Dim cartella = Salvando(Sub() messaggi = Clic(f, "Button7"))
        Assert.Empty(messaggi)
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "FinFlowsScuole Nairobi.xlsx"))
            Dim foglio = libro.Worksheet("ExpAudit")
            Assert.Equal({"Fondazione Scuole", "Scuole Nairobi", "60"}, {foglio.Cell("A5").GetString(), foglio.Cell("B5").GetString(), foglio.Cell("F5").GetString()})
        End Using
    End Sub
End Class
