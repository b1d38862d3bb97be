Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The cost split (RipartizioneSpese > M_Partitadoppia_Ripartisci, from the accounting menu) and the
''' purchases form (GestioneAcquisti_14, opened as the entries hub's Purchases button opens it) on
''' the company of the closing and transfer tests, with a cost account, the transit account of the
''' splits and a supplier whose type names its account.
''' </summary>
Public Class RipartTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from contatti where IdContatto = 700").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (300, @p0, 'D.7.1', 'D.7.1', 10000001, 52, 'D.07', 2, 1)", "Fornitori")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            ' The transit account of the cost splits (TabellaContiUtili 16).
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
            Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 500, @p0)", "Transitorio")
            Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (2, @p0, 300, 300)", "Fornitori")
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (700, @p0, 2)", "Cartoleria Rossi")
        End If
    End Sub

    ''' <summary>Fills the purchases form as a user buying stationery in euro for the NGO does.</summary>
    Private Shared Function Acquisto(data As String) As Form
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "GestioneAcquisti", True))
        Dim f = Azienda.Maschera("GestioneAcquisti_14")
        Scegli(f, "DataCombo1", 700)
        Scegli(f, "DCProgetto", 10000001)
        Scegli(f, "DCBItemBLine", 400)
        Scegli(f, "DataCombo4", 1001)
        Controllo(f, "DataAcquisti").Text = data
        Controllo(f, "DataReport").Text = data
        Controllo(f, "Eurodepositi").Text = "120"
        Controllo(f, "CampoDes").Text = "Carta e penne"
        Return f
    End Function

    ''' <summary>Picks a posting's cost line in RipartizioneSpese (accounting menu, Command2), as
    ''' a user splitting it does, and opens M_Partitadoppia_Ripartisci on it.</summary>
    Private Function Ripartizione(numero As Integer) As List(Of String)
        Apri("Avvio_contabilita")
        Clic(Azienda.Maschera("Avvio_contabilita"), "Command2")
        Dim r = Azienda.Maschera("RipartizioneSpese")
        Controllo(r, "Text1").Text = CStr(numero)
        Scegli(r, "DataCombo1", 1)
        Dim g = CType(Controllo(r, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("numerotransazione").Value) = numero).Cells("numerotransazione")
        Return Clic(r, "Command1")
    End Function

    ''' <summary>The Enter key in a box, as a user confirming it.</summary>
    Private Shared Function Invio(f As Form, nome As String) As List(Of String)
        Return Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, nome), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
    End Function

    <Fact>
    Public Sub UnaSpesaSiRipartisceSuUnAltroProgetto()
        For Each riga In {New Object() {400, 300, 0}, New Object() {100, 0, 300}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (900, 1, @p0, @p0, @p1, 60, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Affitto")
        Next
        Dim messaggi = Ripartizione(900)
        Assert.True(Azienda.Visibile("M_Partitadoppia_Ripartisci"), String.Join("|", messaggi))
        Dim f = Azienda.Maschera("M_Partitadoppia_Ripartisci")
        Assert.Equal("300,00", Controllo(f, "TotaleOriginale").Text)
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSede", 2)
        ' The chosen project and office show by their names, as a user sees the choice.
        Assert.Equal("Pozzi Kenya", Controllo(f, "DcProgetto").Text)
        Assert.Equal("Nairobi", Controllo(f, "ComboSede").Text)
        Scegli(f, "DcBItem", 400)
        Controllo(f, "Description").Text = "Affitto Nairobi"
        Invio(f, "Description")
        Controllo(f, "Data").Text = "10/05/2024"
        Controllo(f, "Data_report").Text = "10/05/2024"
        Controllo(f, "Importo").Text = "300"
        messaggi = Invio(f, "Importo")
        messaggi.AddRange(Clic(f, "Command2"))
        ' The cost leaves the NGO for the transit account, and the project takes it from there.
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, idprogettorendiconto, eurodepositi - europrelievi from partitadoppia where description = @p0 order by numerotransazione, idconto", "Affitto Nairobi")
        Assert.Equal("400:10000001:-300 500:10000001:300 400:10000002:300 500:10000002:-300", String.Join(" ", righe.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1) & ":" & CDec(x(2)).ToString("0"))))
    End Sub

    <Fact>
    Public Sub UnaSpesaDelPeriodoChiusoSiRipartisceDalPrimoGiornoAperto()
        For Each riga In {New Object() {400, 80, 0}, New Object() {100, 0, 80}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (910, 1, @p0, @p0, @p1, 60, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2023, 5, 12), riga(0), riga(1), riga(2), "Affitto 2023")
        Next
        ' The company's books are final up to 31/12/2023 (contatorepd's date).
        If Azienda.Sql(Ditta.Db, "select * from contatorepd").Rows.Count = 0 Then Azienda.Sql(Ditta.Db, "insert into contatorepd (contatore) values (0)")
        Azienda.Sql(Ditta.Db, "update contatorepd set iddate = @p0", New Date(2023, 12, 31))
        Dim messaggi = Ripartizione(910)
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Dim f = Azienda.Maschera("M_Partitadoppia_Ripartisci")
        Assert.Equal("01/01/2024", Controllo(f, "DataOrigine").Text)
        Assert.Equal("01/01/2024", Controllo(f, "DatareportOrigine").Text)
    End Sub

    <Fact>
    Public Sub SenzaIlDirittoDiInserireLaRipartizioneNonSiApre()
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = False
        Apri("Avvio_contabilita")
        Dim messaggi = Clic(Azienda.Maschera("Avvio_contabilita"), "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), messaggi)
        Assert.False(Azienda.Visibile("RipartizioneSpese"))
    End Sub

    <Fact>
    Public Sub UnAcquistoRegistraFornitoreECosto()
        Dim f = Acquisto("15/03/2024")
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_RegistraOk")), messaggi)
        Dim numero = Ultima()
        Assert.Equal("300:0-120 400:120-0", Movimenti(numero))
        Assert.StartsWith("Carta e penne", CStr(Azienda.Sql(Ditta.Db, "select description from partitadoppia where numerotransazione = @p0 and idconto = 400", numero).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub UnAcquistoNelPeriodoChiusoNonSiRegistra()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Acquisto("15/06/2023")
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    ''' <summary>A purchase with a first payment of 50 but no account to pay it from: the save warns
    ''' and posts nothing (it warned, then posted the purchase all the same).</summary>
    <Fact>
    Public Sub UnPagamentoSenzaContoNonRegistraLAcquisto()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Acquisto("18/03/2024")
        Controllo(f, "Acconti").Text = "50"
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_MancaConto")), messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    ''' <summary>The user empties the extra deposit and confirms the first payment with Enter: the
    ''' net total is worked out, 120,00 (the empty box stopped it with an error).</summary>
    <Fact>
    Public Sub IlNettoSiCalcolaConLAccontoAggiuntivoVuoto()
        Dim f = Acquisto("18/03/2024")
        Controllo(f, "Acconti2").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Acconti"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("120,00", Controllo(f, "EmolumentoNetto").Text)
    End Sub
End Class
