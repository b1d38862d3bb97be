Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the asset entry (CespitiInserimento) and correction (CespitiCorrezione) and the
''' year-end closing (ChiusurPerFineEs).
''' </summary>
Public Class SvisteCespitiCorrezioneEArrotondamentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Clicks a button answering Yes to the questions it asks.</summary>
    Private Shared Sub ClicSi(f As Form, bottone As String)
        BudgetCambiTxtTests.Dialoghi(Sub() Azienda.Evento(Controllo(f, bottone), "OnClick", EventArgs.Empty), {}, Enumerable.Repeat(DialogResult.Yes, 9).ToArray())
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

    ''' <summary>Asset correction (CespitiCorrezione): saving again (Command2) an asset whose entry
    ''' 7002 is already booked, with the installation date emptied, fails and keeps the entry's two
    ''' lines (they were deleted before the rewrite failed, and the booking was lost).</summary>
    <Fact>
    Public Sub UnSalvataggioFallitoNonCancellaLaRegistrazione()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Uganda")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (43, @p0, @p1, 2)", "Ferramenta Verdi", "F43")
        For Each conto In {New Object() {403, "Macchinari", 10000002}, New Object() {404, "Fondo macchinari", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 4, 1)", conto(0), conto(1), "B.02." & CStr(conto(0)), conto(2))
        Next
        Azienda.Sql(Ditta.Db, "insert into cespiti (IdCespite, NumeroTransazione, IdSede, IdOrigine, IdField, DataInizioProcedura, DataAcquisto, DataTransazione, IdProgetto, IDConto, IDContatto, Marca, Descrizione, Titolo, NumeroFattura, IdValuta, PrezzoUnitario, Quantità, QuotaAmm, QuotaAmmAcc, Importo, Euro, IDFondo, IDCQuota, IDCondizioni) values (502, 7002, 1, @p0, 1, @p1, @p1, @p1, 10000002, 403, 43, @p2, @p3, @p4, @p5, 1001, 800, 1, 20, 0, 800, 800, 404, 403, 1)", stato, New Date(2024, 4, 10), "Bosch", "Trapano", "TRAP1", "F2")
        For Each conto In {403, 404}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7002, 1, @p0, @p0, @p1, 31, 0, 10000002, 1001, 800, 0, 800, 0, @p2, 1, 1)", New Date(2024, 4, 10), conto, "Trapano")
        Next
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 0 where ID = 10000002")
        Azienda.Campo("VariabiliComuni", "Id_Cespite") = 502.0
        Dim f = Apri("CespitiCorrezione")
        Assert.ThrowsAny(Of Exception)(Function() Clic(f, "Command2"))
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = 7002").Rows(0)(0)))
    End Sub

    ''' <summary>Asset entry (CespitiInserimento): an asset saved (Command2, Yes to booking it) with its
    ''' entry, then saved again with the installation date emptied, fails and keeps the entry's two
    ''' lines (they were deleted before the rewrite failed, and the booking was lost).</summary>
    <Fact>
    Public Sub UnNuovoSalvataggioFallitoNonCancellaLaRegistrazioneDelCespite()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Tanzania")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (44, @p0, @p1, 2)", "Idraulica Neri", "F44")
        For Each conto In {New Object() {405, "Pompe", 10000002}, New Object() {406, "Recupero pompe", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 4, 1)", conto(0), conto(1), "B.02." & CStr(conto(0)), conto(2))
        Next
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 20")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (20, 406, @p0)", "Recupero")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 0 where ID = 10000002")
        Azienda.Sql(Ditta.Db, "insert into contatorepd (Contatore, iddate, Descrizione) select 9900, @p0, @p1 where not exists (select 1 from contatorepd)", New Date(2023, 12, 31), "Contatore Prima Nota")
        Dim f = Apri("CespitiInserimento")
        For Each campo In {New String() {"Descrizione", "Pompa"}, New String() {"Titolo", "POMPA1"}, New String() {"Marca", "Grundfos"}, New String() {"Prezzo", "600"}, New String() {"Quantita", "1"}, New String() {"QuotaAmm", "20"}, New String() {"DataTransazione", "15/03/2024"}, New String() {"DataInstallazione", "15/03/2024"}}
            Controllo(f, campo(0)).Text = campo(1)
        Next
        Scegli(f, "DCStato", stato)
        Scegli(f, "DcProgettoL", 10000002)
        Azienda.Evento(Controllo(f, "DCBItem"), "OnEnter", EventArgs.Empty)
        Scegli(f, "DCBItem", 405)
        Scegli(f, "DCContatti", 44)
        ClicSi(f, "Command2")
        Dim numero = CInt(Controllo(f, "N_pn").Text)
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = @p0", numero).Rows(0)(0)))
        Controllo(f, "DataInstallazione").Text = ""
        Assert.ThrowsAny(Of Exception)(Sub() ClicSi(f, "Command2"))
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = @p0", numero).Rows(0)(0)))
    End Sub

    ''' <summary>Asset correction (CespitiCorrezione): the depreciation of an asset, booked as entry
    ''' 7005, picked in the list and saved again (Command3, Yes to booking it) with its euro amount
    ''' mistyped as "3OO", fails and keeps the entry's two lines (they were deleted before the
    ''' rewrite failed, and the booking was lost).</summary>
    <Fact>
    Public Sub UnAmmortamentoNonRiscrittoNonPerdeLaRegistrazione()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Etiopia")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (45, @p0, @p1, 2)", "Motori Gialli", "F45")
        For Each conto In {New Object() {407, "Veicoli", 10000002}, New Object() {408, "Fondo veicoli", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 4, 1)", conto(0), conto(1), "B.02." & CStr(conto(0)), conto(2))
        Next
        Azienda.Sql(Ditta.Db, "insert into cespiti (IdCespite, NumeroTransazione, IdSede, IdOrigine, IdField, DataInizioProcedura, DataAcquisto, DataTransazione, DataInstallazione, IdProgetto, IDConto, IDContatto, Marca, Descrizione, Titolo, NumeroFattura, IdValuta, PrezzoUnitario, Quantità, QuotaAmm, QuotaAmmAcc, Importo, Euro, IDFondo, IDCQuota, IDCondizioni) values (504, 0, 1, @p0, 1, @p1, @p1, @p1, @p1, 10000002, 407, 45, @p2, @p3, @p4, @p5, 1001, 1500, 1, 20, 0, 1500, 1500, 408, 407, 1)", stato, New Date(2024, 2, 1), "Toyota", "Fuoristrada", "AUTO1", "F3")
        Azienda.Sql(Ditta.Db, "insert into cespitiammortamenti (IdCespite, NumeroTransazione, IdSede, DataInizio, DataFine, IdProgetto, IDConto, IDCondizioni, Descrizione, IdValuta, Importo, Euro, IDCQuota, DataTransazione) values (504, 7005, 1, @p0, @p1, 10000002, 408, 1, @p2, 1001, 300, 300, 407, @p1)", New Date(2024, 1, 1), New Date(2024, 12, 31), "Amm. 2024")
        For Each conto In {408, 407}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7005, 1, @p0, @p0, @p1, 31, 0, 10000002, 1001, 300, 0, 300, 0, @p2, 1, 1)", New Date(2024, 12, 31), conto, "Amm. 2024")
        Next
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 0 where ID = 10000002")
        Azienda.Campo("VariabiliComuni", "Id_Cespite") = 504.0
        Dim f = Apri("CespitiCorrezione")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells("DataTransazione")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Controllo(f, "EuroAmm").Text = "3OO"
        Assert.ThrowsAny(Of Exception)(Sub() ClicSi(f, "Command3"))
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = 7005").Rows(0)(0)))
    End Sub
End Class
