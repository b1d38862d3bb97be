Imports Xunit

''' <summary>
''' Jobs of ValmeRio that gave a wrong result on a slip in the program's own code: the trial
''' balance by donor and the forfait debit note.
''' </summary>
Public Class SvisteBilanciForfaitTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Trial Balances > Button7 (the donors' flows) for the donor of the Kenya project: its
    ''' debt to the donor at the end (DebitiDonorChiusura, column I) is the project's credit on the
    ''' donor account, in the workbook saved as FinFlows.</summary>
    <Fact>
    Public Sub IFlussiDelDonatoreHannoIlSuoDebitoDiChiusura()
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore) values (7, @p0)", "Unione Europea")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 7 where ID = 10000002")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (260, @p0, 'D.07.35', 'D.07.35', 10000001, 52, 'D.07', 2, 1)", "Debiti verso donatori")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (35, 260, @p0)", "Debiti verso donatori")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareBLoco, AvereBLoco, Description, IdSedeCompetenza, IdSedeAmm) values (970, 1, @p0, @p0, 260, 52, 10000002, 10000002, 1001, 0, 700, 0, 700, 0, 700, @p1, 2, 2)", New Date(2024, 5, 10), "Contributo UE")
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        Scegli(f, "DCDonor", "Unione Europea")
        Dim messaggi As New List(Of String)
        Dim cartella = Salvando(Sub() messaggi = Clic(f, "Button7"))
        Assert.Empty(messaggi)
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "FinFlows*.xlsx").Single())
            Dim foglio = libro.Worksheet("ExpAudit")
            Assert.Equal({"Unione Europea", "Pozzi Kenya"}, {foglio.Cell("A5").GetString(), foglio.Cell("B5").GetString()})
            Assert.Equal(700.0, foglio.Cell("I5").GetDouble())
        End Using
    End Sub
End Class
