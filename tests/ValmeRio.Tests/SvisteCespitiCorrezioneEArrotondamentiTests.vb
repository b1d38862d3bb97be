Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the asset correction (CespitiCorrezione) and the year-end closing
''' (ChiusurPerFineEs).
''' </summary>
Public Class SvisteCespitiCorrezioneEArrotondamentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Year-end closing (ChiusurPerFineEs), roundings' page: the work table built
    ''' (DGAButton1) for 31/12/2024, then built again with the end date mistyped as 31/13/2024,
    ''' stays as it was: it does not take the 2023 rounding too (the year filter was skipped and
    ''' every year summed).</summary>
    <Fact>
    Public Sub UnaDataFineErrataNonSommaGliArrotondamentiDiOgniAnno()
        For Each riga In {New Object() {9101, New Date(2023, 6, 30), 110, 0.4D}, New Object() {9102, New Date(2024, 6, 30), 100, 0.3D}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 31, 0, 10000001, 1001, @p3, 0, @p3, 0, @p4, 1, 1)", riga(0), riga(1), riga(2), riga(3), "Arrotondamento")
        Next
        Dim f = Apri("ChiusurPerFineEs")
        For Each fine In {"31/12/2024", "31/13/2024"}
            Controllo(f, "DataFine").Text = fine
            Clic(f, "DGAButton1")
        Next
        Dim tabella = "TMPArrotonda" & Environment.MachineName.Split("."c)(0)
        Assert.Equal({100}, Azienda.Sql(Ditta.Db, "select IDConto from [" & tabella & "]").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>Asset correction (CespitiCorrezione): saving (Command2) the entry of an asset whose
    ''' installation date is empty fails; with the date typed, the next save writes the entry's two
    ''' lines (the failed save left its recordset open, and every later one failed on it).</summary>
    <Fact>
    Public Sub DopoUnSalvataggioFallitoIlCespiteSiRegistra()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Kenya")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (41, @p0, @p1, 2)", "Ferramenta Bianchi", "F41")
        For Each conto In {New Object() {401, "Attrezzature", 10000002}, New Object() {402, "Fondo ammortamento", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 4, 1)", conto(0), conto(1), "B.02." & CStr(conto(0)), conto(2))
        Next
        Azienda.Sql(Ditta.Db, "insert into cespiti (IdCespite, NumeroTransazione, IdSede, IdOrigine, IdField, DataInizioProcedura, DataAcquisto, DataTransazione, IdProgetto, IDConto, IDContatto, Marca, Descrizione, Titolo, NumeroFattura, IdValuta, PrezzoUnitario, Quantità, QuotaAmm, QuotaAmmAcc, Importo, Euro, IDFondo, IDCQuota, IDCondizioni) values (501, 7001, 1, @p0, 1, @p1, @p1, @p1, 10000002, 401, 41, @p2, @p3, @p4, @p5, 1001, 1500, 2, 20, 0, 3000, 3000, 402, 401, 1)", stato, New Date(2024, 3, 15), "Honda", "Generatore", "GEN1", "F1")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 0 where ID = 10000002")
        Azienda.Campo("VariabiliComuni", "Id_Cespite") = 501.0
        Dim f = Apri("CespitiCorrezione")
        Assert.ThrowsAny(Of Exception)(Function() Clic(f, "Command2"))
        Controllo(f, "DataInstallazione").Text = "15/03/2024"
        Clic(f, "Command2")
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = 7001").Rows(0)(0)))
    End Sub
End Class
