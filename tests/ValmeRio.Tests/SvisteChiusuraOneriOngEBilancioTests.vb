Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the year-end closings: the charges-to-NGO entries of ChiusurPerFineEs
''' (RegistraCaOng), and the balance that ChiusuraBilancio stores (Button15) and its definitive
''' closing (Button17), also when one of its entries fails.
''' </summary>
Public Class SvisteChiusuraOneriOngEBilancioTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A fund of the Nairobi project with charges of 1300 KES (10 euro) is closed in four
    ''' lines, two on the project and two on the NGO, each at the rate 130 (the rate was worked out
    ''' from the report columns just zeroed, so every line stored 0; and once an error stopped the
    ''' posting, the third line's withdrawal left unset stopped it after two lines).</summary>
    <Fact>
    Public Sub GliOneriAOngSiChiudonoInQuattroRigheAlCambioDelFondo()
        Dim f = Apri("ChiusurPerFineEs")
        Controllo(f, "DataTransazione").Text = "31/12/2024"
        Controllo(f, "DescrizioneCaONG").Text = "Oneri a ONG 74"
        Dim fondo = Azienda.Campo("ModuliUniversali", "rrcd0")
        CallByName(fondo, "Open", CallType.Method, "select -1300.00 as SaldoOneri, -10.00 as SaldoOneriE, 'Pozzi Kenya' as Titolobreve", Azienda.Campo("ModuliUniversali", "cn"), 1, 2)
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiusurPerFineEsModuliReg", "RegistraCaOng", 2.0, 2.0, 10000002.0, 1002.0, 200.0, 100.0))
        Finally
            CallByName(fondo, "Close", CallType.Method)
        End Try
        Dim righe = Azienda.Sql(Ditta.Db, "select idprogettorendiconto, idconto, eurodepositi, europrelievi, TassoCambio from partitadoppia where Description like @p0 order by idprogettorendiconto, idconto", "Oneri a ONG 74%")
        Assert.Equal({"10000001 100 10-0 130", "10000001 200 0-10 130", "10000002 100 0-10 130", "10000002 200 10-0 130"},
                     righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & CDec(r(2)).ToString("0") & "-" & CDec(r(3)).ToString("0") & " " & CDec(r(4)).ToString("0.##", Globalization.CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>The definitive closing confirmed while the closing table is empty closes nothing:
    ''' the year's postings stay open and the form stays usable (every posting up to the closing
    ''' date was first marked final, and the form was left disabled).</summary>
    <Fact>
    Public Sub IlBilancioDefinitivoSenzaChiusureNonRendeDefinitiLeRegistrazioni()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm, Definito) values (7401, 1, @p0, @p0, 100, 31, 10000001, 10000001, 1001, 50, 0, 50, 0, @p1, 1, 1, 0)", New Date(2024, 5, 10), "Aperta 74")
        Try
            Azienda.Sql("CoGeDatiTemp", "delete from chiusura")
        Catch ex As Exception
            ' No closing was ever computed on this machine: the table is made empty.
            Azienda.Sql("CoGeDatiTemp", "create table chiusura (idconto int)")
        End Try
        Dim f = Apri("ChiusuraBilancio")
        Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
        Dim data = Controllo(f, "DataDefinitiva")
        data.Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Clic(f, "Button17")
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = 7401 and Definito <> 0").Rows(0)(0)))
        Assert.True(f.Enabled)
    End Sub

    ''' <summary>"Memorizzo il bilancio" (Button15) stores the period's movement of a posting that has
    ''' no group in a detail row of its own (the lookup's condition had nothing after "=", so the
    ''' movement was lost).</summary>
    <Fact>
    Public Sub IlBilancioMemorizzaAncheUnaRegistrazioneSenzaGruppo()
        For Each conto In {301, 302, 303, 304, 305}
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (@p0, @p1, @p2)", conto - 300, conto, "Chiusura")
        Next
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7402, 1, @p0, @p0, 100, 10000001, 10000001, 1001, 70, 0, 70, 0, @p1, 1, 1)", New Date(2024, 5, 10), "Senza gruppo 74")
        Dim f = Apri("ChiusuraBilancio")
        Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
        Dim data = Controllo(f, "DataDefinitiva")
        data.Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Clic(f, "Button15")
        Assert.Equal({"70"}, Azienda.Sql(Ditta.Db, "select ParzialeEuroConto from BilancioRiassuntoDettagliato where IdConto = 100 and IdGruppoCoge is null").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0")))
    End Sub

    ''' <summary>The definitive closing (Button17) of a year with a posting on an account that has no
    ''' ledger, so no closing account: the failed closing entry is told to the user, no half-made
    ''' entry stays in the books and the closing date is not stored (the error was skipped, the rest
    ''' of the entries was saved and the closing went on as done).</summary>
    <Fact>
    Public Sub UnaChiusuraDefinitivaFallitaNonLasciaScrittureAMetaNeLaDataDiChiusura()
        Dim db = Ditta.Db
        Azienda.Sql(db, "delete from TabellaContiUtili where ID between 1 and 5")
        Azienda.Sql(db, "insert into contatorepd (Contatore, iddate, Descrizione) select 9900, @p0, @p1 where not exists (select 1 from contatorepd)", New Date(2023, 12, 31), "Contatore Prima Nota")
        Try
            For Each conto In {New Object() {301, "Apertura", 1, 5}, New Object() {302, "Chiusura economica", 2, 5}, New Object() {303, "Avanzo economico", 3, 1},
                               New Object() {304, "Avanzo patrimoniale", 4, 2}, New Object() {305, "Chiusura patrimoniale", 5, 5}}
                Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, 1)", conto(0), conto(1), "Z." & CStr(conto(0)), conto(3))
                Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
            Next
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IDTipoConto) values (420, @p0, 'Z.420', 'Z.420', 10000001, 52, 1)", "Varie")
            For Each riga In {New Object() {420, 80, 0}, New Object() {100, 0, 80}}
                Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7403, 1, @p0, @p0, @p1, 52, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 6, 10), riga(0), riga(1), riga(2), "Varie 74")
            Next
            Dim f = Apri("ChiusuraBilancio")
            Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
            Dim data = Controllo(f, "DataDefinitiva")
            data.Text = "31/12/2024"
            Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
            Clic(f, "Button15")
            Dim chiusoAl = Azienda.Sql(db, "select IdDataBilancio from progetti where id = 10000001").Rows(0)(0)
            Dim messaggi = Clic(f, "Button17")
            Assert.Equal(0, CInt(Azienda.Sql(db, "select count(*) from partitadoppia where Description = 'Chiusura periodo contabile'").Rows(0)(0)))
            Assert.Equal(chiusoAl, Azienda.Sql(db, "select IdDataBilancio from progetti where id = 10000001").Rows(0)(0))
            Assert.Equal(2, messaggi.Count)
            Assert.True(f.Enabled)
        Finally
            Azienda.Sql(db, "delete from TabellaContiUtili where ID between 1 and 5")
        End Try
    End Sub
End Class
